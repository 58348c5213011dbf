Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the I_IdentAluno table.
	''' </summary>
	<Serializable()> _
	Public Partial Class IdentAluno
		Inherits ActiveRecord(Of IdentAluno)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a row not yet in I_IdentAluno. It builds the shared schema if needed, applies
		''' SetDefaults, and marks the record new so that saving it issues an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Alternative new-row constructor. SetDefaults is never called here, and ForceDefaults
		''' runs only when useDatabaseDefaults is True. Either way the record ends up marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the three constructors that want defaults; only New(Boolean) skips it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row through LoadByKey using a PK_IdentAluno value. SetDefaults runs
		''' first, and MarkNew is not called.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row matching one column. For example, New(Columns.Fk_Aluno, 15) asks
		''' LoadByParam for the row whose "FK_Aluno" is 15. Pass the database names from Columns,
		''' not the property names.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called at the top of every constructor, so the 99-column schema is in place before
		''' LoadByKey, LoadByParam or any property access.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access when BaseSchema is still Nothing. This is why shared
		''' callers such as CreateQuery or NomeColumn work before any instance exists.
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
			' The IsSchemaInitialized check limits the build to one run; a second call returns
			' without touching BaseSchema or the provider.
			If Not IsSchemaInitialized Then
				' Bound to the provider "SubSonicProviderIdentificacao", the same name used with
				' DataService.Providers at the end. Changing one without the other would register
				' the schema with a different provider than the one the table uses.
				Dim schema As New TableSchema.Table("I_IdentAluno", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				' The Add order below fixes each column's position, from PK_IdentAluno at 0 to
				' NumUnicoMISI at 98. The typed column properties hard-code those positions.
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Index 0 is the primary key: the only non-nullable column and the only
				' auto-increment one, so the database produces its value on insert.
				Dim colvarPk_IdentAluno As New TableSchema.TableColumn(schema)
				colvarPk_IdentAluno.ColumnName = "PK_IdentAluno"
				colvarPk_IdentAluno.DataType = DbType.Int32
				colvarPk_IdentAluno.MaxLength = 0
				colvarPk_IdentAluno.AutoIncrement = True
				colvarPk_IdentAluno.IsNullable = False
				colvarPk_IdentAluno.IsPrimaryKey = True
				colvarPk_IdentAluno.IsForeignKey = False
				colvarPk_IdentAluno.IsReadOnly = False
				schema.Columns.Add(colvarPk_IdentAluno)

				' Index 1, a nullable Int32, read through the Bi property, which turns NULL into
				' 0.
				Dim colvarBi As New TableSchema.TableColumn(schema)
				colvarBi.ColumnName = "Bi"
				colvarBi.DataType = DbType.Int32
				colvarBi.MaxLength = 0
				colvarBi.AutoIncrement = False
				colvarBi.IsNullable = True
				colvarBi.IsPrimaryKey = False
				colvarBi.IsForeignKey = False
				colvarBi.IsReadOnly = False
				schema.Columns.Add(colvarBi)

				' Index 2, the first of five nullable Boolean columns; their properties read NULL
				' as False.
				Dim colvarBoletimVacinasActualizado As New TableSchema.TableColumn(schema)
				colvarBoletimVacinasActualizado.ColumnName = "BoletimVacinasActualizado"
				colvarBoletimVacinasActualizado.DataType = DbType.Boolean
				colvarBoletimVacinasActualizado.MaxLength = 0
				colvarBoletimVacinasActualizado.AutoIncrement = False
				colvarBoletimVacinasActualizado.IsNullable = True
				colvarBoletimVacinasActualizado.IsPrimaryKey = False
				colvarBoletimVacinasActualizado.IsForeignKey = False
				colvarBoletimVacinasActualizado.IsReadOnly = False
				schema.Columns.Add(colvarBoletimVacinasActualizado)

				' Index 3, a nullable String. MaxLength is 0 here and on every column of this
				' table, so the schema sets no length limit.
				Dim colvarCedula As New TableSchema.TableColumn(schema)
				colvarCedula.ColumnName = "Cedula"
				colvarCedula.DataType = DbType.String
				colvarCedula.MaxLength = 0
				colvarCedula.AutoIncrement = False
				colvarCedula.IsNullable = True
				colvarCedula.IsPrimaryKey = False
				colvarCedula.IsForeignKey = False
				colvarCedula.IsReadOnly = False
				schema.Columns.Add(colvarCedula)

				' Index 4 starts a run of eight nullable Int32 code columns (indexes 4 to 11),
				' none of which carries foreign key metadata.
				Dim colvarCodigo_Deficiencia As New TableSchema.TableColumn(schema)
				colvarCodigo_Deficiencia.ColumnName = "Codigo_Deficiencia"
				colvarCodigo_Deficiencia.DataType = DbType.Int32
				colvarCodigo_Deficiencia.MaxLength = 0
				colvarCodigo_Deficiencia.AutoIncrement = False
				colvarCodigo_Deficiencia.IsNullable = True
				colvarCodigo_Deficiencia.IsPrimaryKey = False
				colvarCodigo_Deficiencia.IsForeignKey = False
				colvarCodigo_Deficiencia.IsReadOnly = False
				schema.Columns.Add(colvarCodigo_Deficiencia)

				' Index 5. Mae and Pai columns like this pair are independent in the schema;
				' nothing links one to the other.
				Dim colvarCodigo_Nivel_Mae As New TableSchema.TableColumn(schema)
				colvarCodigo_Nivel_Mae.ColumnName = "Codigo_Nivel_Mae"
				colvarCodigo_Nivel_Mae.DataType = DbType.Int32
				colvarCodigo_Nivel_Mae.MaxLength = 0
				colvarCodigo_Nivel_Mae.AutoIncrement = False
				colvarCodigo_Nivel_Mae.IsNullable = True
				colvarCodigo_Nivel_Mae.IsPrimaryKey = False
				colvarCodigo_Nivel_Mae.IsForeignKey = False
				colvarCodigo_Nivel_Mae.IsReadOnly = False
				schema.Columns.Add(colvarCodigo_Nivel_Mae)

				' Index 6, the Pai counterpart of index 5.
				Dim colvarCodigo_Nivel_Pai As New TableSchema.TableColumn(schema)
				colvarCodigo_Nivel_Pai.ColumnName = "Codigo_Nivel_Pai"
				colvarCodigo_Nivel_Pai.DataType = DbType.Int32
				colvarCodigo_Nivel_Pai.MaxLength = 0
				colvarCodigo_Nivel_Pai.AutoIncrement = False
				colvarCodigo_Nivel_Pai.IsNullable = True
				colvarCodigo_Nivel_Pai.IsPrimaryKey = False
				colvarCodigo_Nivel_Pai.IsForeignKey = False
				colvarCodigo_Nivel_Pai.IsReadOnly = False
				schema.Columns.Add(colvarCodigo_Nivel_Pai)

				' Index 7, a nullable Int32.
				Dim colvarCodigo_Prof_Mae As New TableSchema.TableColumn(schema)
				colvarCodigo_Prof_Mae.ColumnName = "Codigo_Prof_Mae"
				colvarCodigo_Prof_Mae.DataType = DbType.Int32
				colvarCodigo_Prof_Mae.MaxLength = 0
				colvarCodigo_Prof_Mae.AutoIncrement = False
				colvarCodigo_Prof_Mae.IsNullable = True
				colvarCodigo_Prof_Mae.IsPrimaryKey = False
				colvarCodigo_Prof_Mae.IsForeignKey = False
				colvarCodigo_Prof_Mae.IsReadOnly = False
				schema.Columns.Add(colvarCodigo_Prof_Mae)

				' Index 8, a nullable Int32.
				Dim colvarCodigo_Prof_Pai As New TableSchema.TableColumn(schema)
				colvarCodigo_Prof_Pai.ColumnName = "Codigo_Prof_Pai"
				colvarCodigo_Prof_Pai.DataType = DbType.Int32
				colvarCodigo_Prof_Pai.MaxLength = 0
				colvarCodigo_Prof_Pai.AutoIncrement = False
				colvarCodigo_Prof_Pai.IsNullable = True
				colvarCodigo_Prof_Pai.IsPrimaryKey = False
				colvarCodigo_Prof_Pai.IsForeignKey = False
				colvarCodigo_Prof_Pai.IsReadOnly = False
				schema.Columns.Add(colvarCodigo_Prof_Pai)

				' Index 9, a nullable Int32.
				Dim colvarCodigo_Socio_Mae As New TableSchema.TableColumn(schema)
				colvarCodigo_Socio_Mae.ColumnName = "Codigo_Socio_Mae"
				colvarCodigo_Socio_Mae.DataType = DbType.Int32
				colvarCodigo_Socio_Mae.MaxLength = 0
				colvarCodigo_Socio_Mae.AutoIncrement = False
				colvarCodigo_Socio_Mae.IsNullable = True
				colvarCodigo_Socio_Mae.IsPrimaryKey = False
				colvarCodigo_Socio_Mae.IsForeignKey = False
				colvarCodigo_Socio_Mae.IsReadOnly = False
				schema.Columns.Add(colvarCodigo_Socio_Mae)

				' Index 10, a nullable Int32.
				Dim colvarCodigo_Socio_Pai As New TableSchema.TableColumn(schema)
				colvarCodigo_Socio_Pai.ColumnName = "Codigo_Socio_Pai"
				colvarCodigo_Socio_Pai.DataType = DbType.Int32
				colvarCodigo_Socio_Pai.MaxLength = 0
				colvarCodigo_Socio_Pai.AutoIncrement = False
				colvarCodigo_Socio_Pai.IsNullable = True
				colvarCodigo_Socio_Pai.IsPrimaryKey = False
				colvarCodigo_Socio_Pai.IsForeignKey = False
				colvarCodigo_Socio_Pai.IsReadOnly = False
				schema.Columns.Add(colvarCodigo_Socio_Pai)

				' Index 11, the last of the integer code run.
				Dim colvarCodigo_Transporte As New TableSchema.TableColumn(schema)
				colvarCodigo_Transporte.ColumnName = "Codigo_Transporte"
				colvarCodigo_Transporte.DataType = DbType.Int32
				colvarCodigo_Transporte.MaxLength = 0
				colvarCodigo_Transporte.AutoIncrement = False
				colvarCodigo_Transporte.IsNullable = True
				colvarCodigo_Transporte.IsPrimaryKey = False
				colvarCodigo_Transporte.IsForeignKey = False
				colvarCodigo_Transporte.IsReadOnly = False
				schema.Columns.Add(colvarCodigo_Transporte)

				' Index 12 starts six String columns (12 to 17) that come in Mae and Pai pairs.
				Dim colvarCP3Mae As New TableSchema.TableColumn(schema)
				colvarCP3Mae.ColumnName = "CP3Mae"
				colvarCP3Mae.DataType = DbType.String
				colvarCP3Mae.MaxLength = 0
				colvarCP3Mae.AutoIncrement = False
				colvarCP3Mae.IsNullable = True
				colvarCP3Mae.IsPrimaryKey = False
				colvarCP3Mae.IsForeignKey = False
				colvarCP3Mae.IsReadOnly = False
				schema.Columns.Add(colvarCP3Mae)

				' Index 13, a String.
				Dim colvarCP3Pai As New TableSchema.TableColumn(schema)
				colvarCP3Pai.ColumnName = "CP3Pai"
				colvarCP3Pai.DataType = DbType.String
				colvarCP3Pai.MaxLength = 0
				colvarCP3Pai.AutoIncrement = False
				colvarCP3Pai.IsNullable = True
				colvarCP3Pai.IsPrimaryKey = False
				colvarCP3Pai.IsForeignKey = False
				colvarCP3Pai.IsReadOnly = False
				schema.Columns.Add(colvarCP3Pai)

				' Index 14, a String.
				Dim colvarCP4Mae As New TableSchema.TableColumn(schema)
				colvarCP4Mae.ColumnName = "CP4Mae"
				colvarCP4Mae.DataType = DbType.String
				colvarCP4Mae.MaxLength = 0
				colvarCP4Mae.AutoIncrement = False
				colvarCP4Mae.IsNullable = True
				colvarCP4Mae.IsPrimaryKey = False
				colvarCP4Mae.IsForeignKey = False
				colvarCP4Mae.IsReadOnly = False
				schema.Columns.Add(colvarCP4Mae)

				' Index 15, a String.
				Dim colvarCP4Pai As New TableSchema.TableColumn(schema)
				colvarCP4Pai.ColumnName = "CP4Pai"
				colvarCP4Pai.DataType = DbType.String
				colvarCP4Pai.MaxLength = 0
				colvarCP4Pai.AutoIncrement = False
				colvarCP4Pai.IsNullable = True
				colvarCP4Pai.IsPrimaryKey = False
				colvarCP4Pai.IsForeignKey = False
				colvarCP4Pai.IsReadOnly = False
				schema.Columns.Add(colvarCP4Pai)

				' Index 16, a String.
				Dim colvarCPLocalidadeMae As New TableSchema.TableColumn(schema)
				colvarCPLocalidadeMae.ColumnName = "CPLocalidadeMae"
				colvarCPLocalidadeMae.DataType = DbType.String
				colvarCPLocalidadeMae.MaxLength = 0
				colvarCPLocalidadeMae.AutoIncrement = False
				colvarCPLocalidadeMae.IsNullable = True
				colvarCPLocalidadeMae.IsPrimaryKey = False
				colvarCPLocalidadeMae.IsForeignKey = False
				colvarCPLocalidadeMae.IsReadOnly = False
				schema.Columns.Add(colvarCPLocalidadeMae)

				' Index 17, the end of the Mae/Pai String run.
				Dim colvarCPLocalidadePai As New TableSchema.TableColumn(schema)
				colvarCPLocalidadePai.ColumnName = "CPLocalidadePai"
				colvarCPLocalidadePai.DataType = DbType.String
				colvarCPLocalidadePai.MaxLength = 0
				colvarCPLocalidadePai.AutoIncrement = False
				colvarCPLocalidadePai.IsNullable = True
				colvarCPLocalidadePai.IsPrimaryKey = False
				colvarCPLocalidadePai.IsForeignKey = False
				colvarCPLocalidadePai.IsReadOnly = False
				schema.Columns.Add(colvarCPLocalidadePai)

				' Index 18, the first of nine nullable DateTime columns. The properties for all
				' nine substitute 1 January 1900 for NULL.
				Dim colvarData_Alt As New TableSchema.TableColumn(schema)
				colvarData_Alt.ColumnName = "Data_Alt"
				colvarData_Alt.DataType = DbType.DateTime
				colvarData_Alt.MaxLength = 0
				colvarData_Alt.AutoIncrement = False
				colvarData_Alt.IsNullable = True
				colvarData_Alt.IsPrimaryKey = False
				colvarData_Alt.IsForeignKey = False
				colvarData_Alt.IsReadOnly = False
				schema.Columns.Add(colvarData_Alt)

				' Index 19, a DateTime.
				Dim colvarData_Bi As New TableSchema.TableColumn(schema)
				colvarData_Bi.ColumnName = "Data_Bi"
				colvarData_Bi.DataType = DbType.DateTime
				colvarData_Bi.MaxLength = 0
				colvarData_Bi.AutoIncrement = False
				colvarData_Bi.IsNullable = True
				colvarData_Bi.IsPrimaryKey = False
				colvarData_Bi.IsForeignKey = False
				colvarData_Bi.IsReadOnly = False
				schema.Columns.Add(colvarData_Bi)

				' Index 20, a DateTime.
				Dim colvarDataNascimento_Mae As New TableSchema.TableColumn(schema)
				colvarDataNascimento_Mae.ColumnName = "DataNascimento_Mae"
				colvarDataNascimento_Mae.DataType = DbType.DateTime
				colvarDataNascimento_Mae.MaxLength = 0
				colvarDataNascimento_Mae.AutoIncrement = False
				colvarDataNascimento_Mae.IsNullable = True
				colvarDataNascimento_Mae.IsPrimaryKey = False
				colvarDataNascimento_Mae.IsForeignKey = False
				colvarDataNascimento_Mae.IsReadOnly = False
				schema.Columns.Add(colvarDataNascimento_Mae)

				' Index 21, a DateTime.
				Dim colvarDataNascimento_Pai As New TableSchema.TableColumn(schema)
				colvarDataNascimento_Pai.ColumnName = "DataNascimento_Pai"
				colvarDataNascimento_Pai.DataType = DbType.DateTime
				colvarDataNascimento_Pai.MaxLength = 0
				colvarDataNascimento_Pai.AutoIncrement = False
				colvarDataNascimento_Pai.IsNullable = True
				colvarDataNascimento_Pai.IsPrimaryKey = False
				colvarDataNascimento_Pai.IsForeignKey = False
				colvarDataNascimento_Pai.IsReadOnly = False
				schema.Columns.Add(colvarDataNascimento_Pai)

				' Index 22, closing the five consecutive DateTime columns (18 to 22).
				Dim colvarDataProximaVacina As New TableSchema.TableColumn(schema)
				colvarDataProximaVacina.ColumnName = "DataProximaVacina"
				colvarDataProximaVacina.DataType = DbType.DateTime
				colvarDataProximaVacina.MaxLength = 0
				colvarDataProximaVacina.AutoIncrement = False
				colvarDataProximaVacina.IsNullable = True
				colvarDataProximaVacina.IsPrimaryKey = False
				colvarDataProximaVacina.IsForeignKey = False
				colvarDataProximaVacina.IsReadOnly = False
				schema.Columns.Add(colvarDataProximaVacina)

				' Index 23, a nullable Boolean.
				Dim colvarDeslocado As New TableSchema.TableColumn(schema)
				colvarDeslocado.ColumnName = "Deslocado"
				colvarDeslocado.DataType = DbType.Boolean
				colvarDeslocado.MaxLength = 0
				colvarDeslocado.AutoIncrement = False
				colvarDeslocado.IsNullable = True
				colvarDeslocado.IsPrimaryKey = False
				colvarDeslocado.IsForeignKey = False
				colvarDeslocado.IsReadOnly = False
				schema.Columns.Add(colvarDeslocado)

				' Index 24, a String.
				Dim colvarDocIdent_Mae As New TableSchema.TableColumn(schema)
				colvarDocIdent_Mae.ColumnName = "DocIdent_Mae"
				colvarDocIdent_Mae.DataType = DbType.String
				colvarDocIdent_Mae.MaxLength = 0
				colvarDocIdent_Mae.AutoIncrement = False
				colvarDocIdent_Mae.IsNullable = True
				colvarDocIdent_Mae.IsPrimaryKey = False
				colvarDocIdent_Mae.IsForeignKey = False
				colvarDocIdent_Mae.IsReadOnly = False
				schema.Columns.Add(colvarDocIdent_Mae)

				' Index 25, a String.
				Dim colvarDocIdent_Pai As New TableSchema.TableColumn(schema)
				colvarDocIdent_Pai.ColumnName = "DocIdent_Pai"
				colvarDocIdent_Pai.DataType = DbType.String
				colvarDocIdent_Pai.MaxLength = 0
				colvarDocIdent_Pai.AutoIncrement = False
				colvarDocIdent_Pai.IsNullable = True
				colvarDocIdent_Pai.IsPrimaryKey = False
				colvarDocIdent_Pai.IsForeignKey = False
				colvarDocIdent_Pai.IsReadOnly = False
				schema.Columns.Add(colvarDocIdent_Pai)

				' Index 26, a String; the schema places no format rule on it.
				Dim colvarEmail As New TableSchema.TableColumn(schema)
				colvarEmail.ColumnName = "Email"
				colvarEmail.DataType = DbType.String
				colvarEmail.MaxLength = 0
				colvarEmail.AutoIncrement = False
				colvarEmail.IsNullable = True
				colvarEmail.IsPrimaryKey = False
				colvarEmail.IsForeignKey = False
				colvarEmail.IsReadOnly = False
				schema.Columns.Add(colvarEmail)

				' Index 27, a String.
				Dim colvarEmail_Mae As New TableSchema.TableColumn(schema)
				colvarEmail_Mae.ColumnName = "Email_Mae"
				colvarEmail_Mae.DataType = DbType.String
				colvarEmail_Mae.MaxLength = 0
				colvarEmail_Mae.AutoIncrement = False
				colvarEmail_Mae.IsNullable = True
				colvarEmail_Mae.IsPrimaryKey = False
				colvarEmail_Mae.IsForeignKey = False
				colvarEmail_Mae.IsReadOnly = False
				schema.Columns.Add(colvarEmail_Mae)

				' Index 28, a String.
				Dim colvarEmail_Pai As New TableSchema.TableColumn(schema)
				colvarEmail_Pai.ColumnName = "Email_Pai"
				colvarEmail_Pai.DataType = DbType.String
				colvarEmail_Pai.MaxLength = 0
				colvarEmail_Pai.AutoIncrement = False
				colvarEmail_Pai.IsNullable = True
				colvarEmail_Pai.IsPrimaryKey = False
				colvarEmail_Pai.IsForeignKey = False
				colvarEmail_Pai.IsReadOnly = False
				schema.Columns.Add(colvarEmail_Pai)

				' Index 29, a String.
				Dim colvarEmailInstitucional As New TableSchema.TableColumn(schema)
				colvarEmailInstitucional.ColumnName = "EmailInstitucional"
				colvarEmailInstitucional.DataType = DbType.String
				colvarEmailInstitucional.MaxLength = 0
				colvarEmailInstitucional.AutoIncrement = False
				colvarEmailInstitucional.IsNullable = True
				colvarEmailInstitucional.IsPrimaryKey = False
				colvarEmailInstitucional.IsForeignKey = False
				colvarEmailInstitucional.IsReadOnly = False
				schema.Columns.Add(colvarEmailInstitucional)

				' Index 30, a String.
				Dim colvarEntidadeEmpregadoraMae As New TableSchema.TableColumn(schema)
				colvarEntidadeEmpregadoraMae.ColumnName = "EntidadeEmpregadoraMae"
				colvarEntidadeEmpregadoraMae.DataType = DbType.String
				colvarEntidadeEmpregadoraMae.MaxLength = 0
				colvarEntidadeEmpregadoraMae.AutoIncrement = False
				colvarEntidadeEmpregadoraMae.IsNullable = True
				colvarEntidadeEmpregadoraMae.IsPrimaryKey = False
				colvarEntidadeEmpregadoraMae.IsForeignKey = False
				colvarEntidadeEmpregadoraMae.IsReadOnly = False
				schema.Columns.Add(colvarEntidadeEmpregadoraMae)

				' Index 31, a String.
				Dim colvarEntidadeEmpregadoraPai As New TableSchema.TableColumn(schema)
				colvarEntidadeEmpregadoraPai.ColumnName = "EntidadeEmpregadoraPai"
				colvarEntidadeEmpregadoraPai.DataType = DbType.String
				colvarEntidadeEmpregadoraPai.MaxLength = 0
				colvarEntidadeEmpregadoraPai.AutoIncrement = False
				colvarEntidadeEmpregadoraPai.IsNullable = True
				colvarEntidadeEmpregadoraPai.IsPrimaryKey = False
				colvarEntidadeEmpregadoraPai.IsForeignKey = False
				colvarEntidadeEmpregadoraPai.IsReadOnly = False
				schema.Columns.Add(colvarEntidadeEmpregadoraPai)

				' Index 32, a nullable Boolean.
				Dim colvarFalecido_Mae As New TableSchema.TableColumn(schema)
				colvarFalecido_Mae.ColumnName = "Falecido_Mae"
				colvarFalecido_Mae.DataType = DbType.Boolean
				colvarFalecido_Mae.MaxLength = 0
				colvarFalecido_Mae.AutoIncrement = False
				colvarFalecido_Mae.IsNullable = True
				colvarFalecido_Mae.IsPrimaryKey = False
				colvarFalecido_Mae.IsForeignKey = False
				colvarFalecido_Mae.IsReadOnly = False
				schema.Columns.Add(colvarFalecido_Mae)

				' Index 33, a nullable Boolean.
				Dim colvarFalecido_Pai As New TableSchema.TableColumn(schema)
				colvarFalecido_Pai.ColumnName = "Falecido_Pai"
				colvarFalecido_Pai.DataType = DbType.Boolean
				colvarFalecido_Pai.MaxLength = 0
				colvarFalecido_Pai.AutoIncrement = False
				colvarFalecido_Pai.IsNullable = True
				colvarFalecido_Pai.IsPrimaryKey = False
				colvarFalecido_Pai.IsForeignKey = False
				colvarFalecido_Pai.IsReadOnly = False
				schema.Columns.Add(colvarFalecido_Pai)

				Dim colvarFax As New TableSchema.TableColumn(schema)
				colvarFax.ColumnName = "Fax"
				colvarFax.DataType = DbType.String
				colvarFax.MaxLength = 0
				colvarFax.AutoIncrement = False
				colvarFax.IsNullable = True
				colvarFax.IsPrimaryKey = False
				colvarFax.IsForeignKey = False
				colvarFax.IsReadOnly = False
				schema.Columns.Add(colvarFax)

				' Index 35, a nullable Int32, not a Boolean, so its property returns 0 for NULL
				' and accepts any Integer.
				Dim colvarFilhoAntigoAluno As New TableSchema.TableColumn(schema)
				colvarFilhoAntigoAluno.ColumnName = "FilhoAntigoAluno"
				colvarFilhoAntigoAluno.DataType = DbType.Int32
				colvarFilhoAntigoAluno.MaxLength = 0
				colvarFilhoAntigoAluno.AutoIncrement = False
				colvarFilhoAntigoAluno.IsNullable = True
				colvarFilhoAntigoAluno.IsPrimaryKey = False
				colvarFilhoAntigoAluno.IsForeignKey = False
				colvarFilhoAntigoAluno.IsReadOnly = False
				schema.Columns.Add(colvarFilhoAntigoAluno)

				' Index 36, one of only two columns in this table marked as foreign keys; it
				' references D_Aluno.
				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = True
				colvarFk_Aluno.IsReadOnly = False
				colvarFk_Aluno.ForeignKeyTableName = "D_Aluno"
				schema.Columns.Add(colvarFk_Aluno)

				' Index 37, the second foreign key, referencing D_Escola.
				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "D_Escola"
				schema.Columns.Add(colvarFk_Escola)

				' Index 38, a nullable Boolean.
				Dim colvarFotografia As New TableSchema.TableColumn(schema)
				colvarFotografia.ColumnName = "Fotografia"
				colvarFotografia.DataType = DbType.Boolean
				colvarFotografia.MaxLength = 0
				colvarFotografia.AutoIncrement = False
				colvarFotografia.IsNullable = True
				colvarFotografia.IsPrimaryKey = False
				colvarFotografia.IsForeignKey = False
				colvarFotografia.IsReadOnly = False
				schema.Columns.Add(colvarFotografia)

				' Index 39, a DateTime. The list is mostly alphabetical, so it sits apart from
				' Data_Alt at 18.
				Dim colvarHora_Alt As New TableSchema.TableColumn(schema)
				colvarHora_Alt.ColumnName = "Hora_Alt"
				colvarHora_Alt.DataType = DbType.DateTime
				colvarHora_Alt.MaxLength = 0
				colvarHora_Alt.AutoIncrement = False
				colvarHora_Alt.IsNullable = True
				colvarHora_Alt.IsPrimaryKey = False
				colvarHora_Alt.IsForeignKey = False
				colvarHora_Alt.IsReadOnly = False
				schema.Columns.Add(colvarHora_Alt)

				' Index 40, a String.
				Dim colvarIban As New TableSchema.TableColumn(schema)
				colvarIban.ColumnName = "Iban"
				colvarIban.DataType = DbType.String
				colvarIban.MaxLength = 0
				colvarIban.AutoIncrement = False
				colvarIban.IsNullable = True
				colvarIban.IsPrimaryKey = False
				colvarIban.IsForeignKey = False
				colvarIban.IsReadOnly = False
				schema.Columns.Add(colvarIban)

				' Index 41 starts a run of Int32 Id_ columns. None is marked as a foreign key, so
				' the schema names no referenced table for any of them.
				Dim colvarId_Arquivo As New TableSchema.TableColumn(schema)
				colvarId_Arquivo.ColumnName = "Id_Arquivo"
				colvarId_Arquivo.DataType = DbType.Int32
				colvarId_Arquivo.MaxLength = 0
				colvarId_Arquivo.AutoIncrement = False
				colvarId_Arquivo.IsNullable = True
				colvarId_Arquivo.IsPrimaryKey = False
				colvarId_Arquivo.IsForeignKey = False
				colvarId_Arquivo.IsReadOnly = False
				schema.Columns.Add(colvarId_Arquivo)

				' Index 42, an Int32.
				Dim colvarId_Codigo_Postal As New TableSchema.TableColumn(schema)
				colvarId_Codigo_Postal.ColumnName = "Id_Codigo_Postal"
				colvarId_Codigo_Postal.DataType = DbType.Int32
				colvarId_Codigo_Postal.MaxLength = 0
				colvarId_Codigo_Postal.AutoIncrement = False
				colvarId_Codigo_Postal.IsNullable = True
				colvarId_Codigo_Postal.IsPrimaryKey = False
				colvarId_Codigo_Postal.IsForeignKey = False
				colvarId_Codigo_Postal.IsReadOnly = False
				schema.Columns.Add(colvarId_Codigo_Postal)

				' Index 43, an Int32.
				Dim colvarId_Freguesia_Residencia As New TableSchema.TableColumn(schema)
				colvarId_Freguesia_Residencia.ColumnName = "Id_Freguesia_Residencia"
				colvarId_Freguesia_Residencia.DataType = DbType.Int32
				colvarId_Freguesia_Residencia.MaxLength = 0
				colvarId_Freguesia_Residencia.AutoIncrement = False
				colvarId_Freguesia_Residencia.IsNullable = True
				colvarId_Freguesia_Residencia.IsPrimaryKey = False
				colvarId_Freguesia_Residencia.IsForeignKey = False
				colvarId_Freguesia_Residencia.IsReadOnly = False
				schema.Columns.Add(colvarId_Freguesia_Residencia)

				' Index 44, an Int32.
				Dim colvarId_GrupoCultural As New TableSchema.TableColumn(schema)
				colvarId_GrupoCultural.ColumnName = "Id_GrupoCultural"
				colvarId_GrupoCultural.DataType = DbType.Int32
				colvarId_GrupoCultural.MaxLength = 0
				colvarId_GrupoCultural.AutoIncrement = False
				colvarId_GrupoCultural.IsNullable = True
				colvarId_GrupoCultural.IsPrimaryKey = False
				colvarId_GrupoCultural.IsForeignKey = False
				colvarId_GrupoCultural.IsReadOnly = False
				schema.Columns.Add(colvarId_GrupoCultural)

				' Index 45. Unlike its Id_ neighbours this is a String, so its property applies no
				' 0 substitution.
				Dim colvarId_Igefe As New TableSchema.TableColumn(schema)
				colvarId_Igefe.ColumnName = "Id_Igefe"
				colvarId_Igefe.DataType = DbType.String
				colvarId_Igefe.MaxLength = 0
				colvarId_Igefe.AutoIncrement = False
				colvarId_Igefe.IsNullable = True
				colvarId_Igefe.IsPrimaryKey = False
				colvarId_Igefe.IsForeignKey = False
				colvarId_Igefe.IsReadOnly = False
				schema.Columns.Add(colvarId_Igefe)

				' Index 46, an Int32.
				Dim colvarId_Nacionalidade As New TableSchema.TableColumn(schema)
				colvarId_Nacionalidade.ColumnName = "Id_Nacionalidade"
				colvarId_Nacionalidade.DataType = DbType.Int32
				colvarId_Nacionalidade.MaxLength = 0
				colvarId_Nacionalidade.AutoIncrement = False
				colvarId_Nacionalidade.IsNullable = True
				colvarId_Nacionalidade.IsPrimaryKey = False
				colvarId_Nacionalidade.IsForeignKey = False
				colvarId_Nacionalidade.IsReadOnly = False
				schema.Columns.Add(colvarId_Nacionalidade)

				' Index 47, an Int32.
				Dim colvarId_Nacionalidade_Mae As New TableSchema.TableColumn(schema)
				colvarId_Nacionalidade_Mae.ColumnName = "Id_Nacionalidade_Mae"
				colvarId_Nacionalidade_Mae.DataType = DbType.Int32
				colvarId_Nacionalidade_Mae.MaxLength = 0
				colvarId_Nacionalidade_Mae.AutoIncrement = False
				colvarId_Nacionalidade_Mae.IsNullable = True
				colvarId_Nacionalidade_Mae.IsPrimaryKey = False
				colvarId_Nacionalidade_Mae.IsForeignKey = False
				colvarId_Nacionalidade_Mae.IsReadOnly = False
				schema.Columns.Add(colvarId_Nacionalidade_Mae)

				' Index 48, an Int32.
				Dim colvarId_Nacionalidade_Pai As New TableSchema.TableColumn(schema)
				colvarId_Nacionalidade_Pai.ColumnName = "Id_Nacionalidade_Pai"
				colvarId_Nacionalidade_Pai.DataType = DbType.Int32
				colvarId_Nacionalidade_Pai.MaxLength = 0
				colvarId_Nacionalidade_Pai.AutoIncrement = False
				colvarId_Nacionalidade_Pai.IsNullable = True
				colvarId_Nacionalidade_Pai.IsPrimaryKey = False
				colvarId_Nacionalidade_Pai.IsForeignKey = False
				colvarId_Nacionalidade_Pai.IsReadOnly = False
				schema.Columns.Add(colvarId_Nacionalidade_Pai)

				' Index 49, an Int32.
				Dim colvarId_Naturalidade As New TableSchema.TableColumn(schema)
				colvarId_Naturalidade.ColumnName = "Id_Naturalidade"
				colvarId_Naturalidade.DataType = DbType.Int32
				colvarId_Naturalidade.MaxLength = 0
				colvarId_Naturalidade.AutoIncrement = False
				colvarId_Naturalidade.IsNullable = True
				colvarId_Naturalidade.IsPrimaryKey = False
				colvarId_Naturalidade.IsForeignKey = False
				colvarId_Naturalidade.IsReadOnly = False
				schema.Columns.Add(colvarId_Naturalidade)

				' Index 50, an Int32.
				Dim colvarId_Naturalidade_Mae As New TableSchema.TableColumn(schema)
				colvarId_Naturalidade_Mae.ColumnName = "Id_Naturalidade_Mae"
				colvarId_Naturalidade_Mae.DataType = DbType.Int32
				colvarId_Naturalidade_Mae.MaxLength = 0
				colvarId_Naturalidade_Mae.AutoIncrement = False
				colvarId_Naturalidade_Mae.IsNullable = True
				colvarId_Naturalidade_Mae.IsPrimaryKey = False
				colvarId_Naturalidade_Mae.IsForeignKey = False
				colvarId_Naturalidade_Mae.IsReadOnly = False
				schema.Columns.Add(colvarId_Naturalidade_Mae)

				' Index 51, an Int32.
				Dim colvarId_Naturalidade_Pai As New TableSchema.TableColumn(schema)
				colvarId_Naturalidade_Pai.ColumnName = "Id_Naturalidade_Pai"
				colvarId_Naturalidade_Pai.DataType = DbType.Int32
				colvarId_Naturalidade_Pai.MaxLength = 0
				colvarId_Naturalidade_Pai.AutoIncrement = False
				colvarId_Naturalidade_Pai.IsNullable = True
				colvarId_Naturalidade_Pai.IsPrimaryKey = False
				colvarId_Naturalidade_Pai.IsForeignKey = False
				colvarId_Naturalidade_Pai.IsReadOnly = False
				schema.Columns.Add(colvarId_Naturalidade_Pai)

				' Index 52, an Int32.
				Dim colvarId_NaturalidadePais As New TableSchema.TableColumn(schema)
				colvarId_NaturalidadePais.ColumnName = "Id_NaturalidadePais"
				colvarId_NaturalidadePais.DataType = DbType.Int32
				colvarId_NaturalidadePais.MaxLength = 0
				colvarId_NaturalidadePais.AutoIncrement = False
				colvarId_NaturalidadePais.IsNullable = True
				colvarId_NaturalidadePais.IsPrimaryKey = False
				colvarId_NaturalidadePais.IsForeignKey = False
				colvarId_NaturalidadePais.IsReadOnly = False
				schema.Columns.Add(colvarId_NaturalidadePais)

				' Index 53, an Int32.
				Dim colvarId_PaisEmissorDoc As New TableSchema.TableColumn(schema)
				colvarId_PaisEmissorDoc.ColumnName = "Id_PaisEmissorDoc"
				colvarId_PaisEmissorDoc.DataType = DbType.Int32
				colvarId_PaisEmissorDoc.MaxLength = 0
				colvarId_PaisEmissorDoc.AutoIncrement = False
				colvarId_PaisEmissorDoc.IsNullable = True
				colvarId_PaisEmissorDoc.IsPrimaryKey = False
				colvarId_PaisEmissorDoc.IsForeignKey = False
				colvarId_PaisEmissorDoc.IsReadOnly = False
				schema.Columns.Add(colvarId_PaisEmissorDoc)

				' Index 54, an Int32.
				Dim colvarId_PaisEmissorDoc_Mae As New TableSchema.TableColumn(schema)
				colvarId_PaisEmissorDoc_Mae.ColumnName = "Id_PaisEmissorDoc_Mae"
				colvarId_PaisEmissorDoc_Mae.DataType = DbType.Int32
				colvarId_PaisEmissorDoc_Mae.MaxLength = 0
				colvarId_PaisEmissorDoc_Mae.AutoIncrement = False
				colvarId_PaisEmissorDoc_Mae.IsNullable = True
				colvarId_PaisEmissorDoc_Mae.IsPrimaryKey = False
				colvarId_PaisEmissorDoc_Mae.IsForeignKey = False
				colvarId_PaisEmissorDoc_Mae.IsReadOnly = False
				schema.Columns.Add(colvarId_PaisEmissorDoc_Mae)

				' Index 55, an Int32.
				Dim colvarId_PaisEmissorDoc_Pai As New TableSchema.TableColumn(schema)
				colvarId_PaisEmissorDoc_Pai.ColumnName = "Id_PaisEmissorDoc_Pai"
				colvarId_PaisEmissorDoc_Pai.DataType = DbType.Int32
				colvarId_PaisEmissorDoc_Pai.MaxLength = 0
				colvarId_PaisEmissorDoc_Pai.AutoIncrement = False
				colvarId_PaisEmissorDoc_Pai.IsNullable = True
				colvarId_PaisEmissorDoc_Pai.IsPrimaryKey = False
				colvarId_PaisEmissorDoc_Pai.IsForeignKey = False
				colvarId_PaisEmissorDoc_Pai.IsReadOnly = False
				schema.Columns.Add(colvarId_PaisEmissorDoc_Pai)

				' Index 56, an Int32.
				Dim colvarId_Posto As New TableSchema.TableColumn(schema)
				colvarId_Posto.ColumnName = "Id_Posto"
				colvarId_Posto.DataType = DbType.Int32
				colvarId_Posto.MaxLength = 0
				colvarId_Posto.AutoIncrement = False
				colvarId_Posto.IsNullable = True
				colvarId_Posto.IsPrimaryKey = False
				colvarId_Posto.IsForeignKey = False
				colvarId_Posto.IsReadOnly = False
				schema.Columns.Add(colvarId_Posto)

				' Index 57, an Int32.
				Dim colvarId_Servico_Social As New TableSchema.TableColumn(schema)
				colvarId_Servico_Social.ColumnName = "Id_Servico_Social"
				colvarId_Servico_Social.DataType = DbType.Int32
				colvarId_Servico_Social.MaxLength = 0
				colvarId_Servico_Social.AutoIncrement = False
				colvarId_Servico_Social.IsNullable = True
				colvarId_Servico_Social.IsPrimaryKey = False
				colvarId_Servico_Social.IsForeignKey = False
				colvarId_Servico_Social.IsReadOnly = False
				schema.Columns.Add(colvarId_Servico_Social)

				' Index 58, an Int32.
				Dim colvarId_SituacaoEmp_Mae As New TableSchema.TableColumn(schema)
				colvarId_SituacaoEmp_Mae.ColumnName = "Id_SituacaoEmp_Mae"
				colvarId_SituacaoEmp_Mae.DataType = DbType.Int32
				colvarId_SituacaoEmp_Mae.MaxLength = 0
				colvarId_SituacaoEmp_Mae.AutoIncrement = False
				colvarId_SituacaoEmp_Mae.IsNullable = True
				colvarId_SituacaoEmp_Mae.IsPrimaryKey = False
				colvarId_SituacaoEmp_Mae.IsForeignKey = False
				colvarId_SituacaoEmp_Mae.IsReadOnly = False
				schema.Columns.Add(colvarId_SituacaoEmp_Mae)

				' Index 59, an Int32.
				Dim colvarId_SituacaoEmp_Pai As New TableSchema.TableColumn(schema)
				colvarId_SituacaoEmp_Pai.ColumnName = "Id_SituacaoEmp_Pai"
				colvarId_SituacaoEmp_Pai.DataType = DbType.Int32
				colvarId_SituacaoEmp_Pai.MaxLength = 0
				colvarId_SituacaoEmp_Pai.AutoIncrement = False
				colvarId_SituacaoEmp_Pai.IsNullable = True
				colvarId_SituacaoEmp_Pai.IsPrimaryKey = False
				colvarId_SituacaoEmp_Pai.IsForeignKey = False
				colvarId_SituacaoEmp_Pai.IsReadOnly = False
				schema.Columns.Add(colvarId_SituacaoEmp_Pai)

				' Index 60, an Int32.
				Dim colvarId_TipoDocIdent As New TableSchema.TableColumn(schema)
				colvarId_TipoDocIdent.ColumnName = "Id_TipoDocIdent"
				colvarId_TipoDocIdent.DataType = DbType.Int32
				colvarId_TipoDocIdent.MaxLength = 0
				colvarId_TipoDocIdent.AutoIncrement = False
				colvarId_TipoDocIdent.IsNullable = True
				colvarId_TipoDocIdent.IsPrimaryKey = False
				colvarId_TipoDocIdent.IsForeignKey = False
				colvarId_TipoDocIdent.IsReadOnly = False
				schema.Columns.Add(colvarId_TipoDocIdent)

				' Index 61, an Int32.
				Dim colvarId_Utilizador As New TableSchema.TableColumn(schema)
				colvarId_Utilizador.ColumnName = "Id_Utilizador"
				colvarId_Utilizador.DataType = DbType.Int32
				colvarId_Utilizador.MaxLength = 0
				colvarId_Utilizador.AutoIncrement = False
				colvarId_Utilizador.IsNullable = True
				colvarId_Utilizador.IsPrimaryKey = False
				colvarId_Utilizador.IsForeignKey = False
				colvarId_Utilizador.IsReadOnly = False
				schema.Columns.Add(colvarId_Utilizador)

				' Index 62, an Int32. It has no underscore after "Id", unlike the columns above,
				' and the Columns constant keeps that spelling.
				Dim colvarIdTipoDocMae As New TableSchema.TableColumn(schema)
				colvarIdTipoDocMae.ColumnName = "IdTipoDocMae"
				colvarIdTipoDocMae.DataType = DbType.Int32
				colvarIdTipoDocMae.MaxLength = 0
				colvarIdTipoDocMae.AutoIncrement = False
				colvarIdTipoDocMae.IsNullable = True
				colvarIdTipoDocMae.IsPrimaryKey = False
				colvarIdTipoDocMae.IsForeignKey = False
				colvarIdTipoDocMae.IsReadOnly = False
				schema.Columns.Add(colvarIdTipoDocMae)

				' Index 63, an Int32.
				Dim colvarIdTipoDocPai As New TableSchema.TableColumn(schema)
				colvarIdTipoDocPai.ColumnName = "IdTipoDocPai"
				colvarIdTipoDocPai.DataType = DbType.Int32
				colvarIdTipoDocPai.MaxLength = 0
				colvarIdTipoDocPai.AutoIncrement = False
				colvarIdTipoDocPai.IsNullable = True
				colvarIdTipoDocPai.IsPrimaryKey = False
				colvarIdTipoDocPai.IsForeignKey = False
				colvarIdTipoDocPai.IsReadOnly = False
				schema.Columns.Add(colvarIdTipoDocPai)

				' Index 64, a String.
				Dim colvarMae As New TableSchema.TableColumn(schema)
				colvarMae.ColumnName = "Mae"
				colvarMae.DataType = DbType.String
				colvarMae.MaxLength = 0
				colvarMae.AutoIncrement = False
				colvarMae.IsNullable = True
				colvarMae.IsPrimaryKey = False
				colvarMae.IsForeignKey = False
				colvarMae.IsReadOnly = False
				schema.Columns.Add(colvarMae)

				' Index 65, a String. Its Pai counterpart is not next to it but at index 81.
				Dim colvarMoradaMae As New TableSchema.TableColumn(schema)
				colvarMoradaMae.ColumnName = "MoradaMae"
				colvarMoradaMae.DataType = DbType.String
				colvarMoradaMae.MaxLength = 0
				colvarMoradaMae.AutoIncrement = False
				colvarMoradaMae.IsNullable = True
				colvarMoradaMae.IsPrimaryKey = False
				colvarMoradaMae.IsForeignKey = False
				colvarMoradaMae.IsReadOnly = False
				schema.Columns.Add(colvarMoradaMae)

				' Index 66, a nullable DateTime. IsReadOnly is False, so it is written through its
				' property like any other column.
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

				' Index 67, a String.
				Dim colvarN_Benef As New TableSchema.TableColumn(schema)
				colvarN_Benef.ColumnName = "N_Benef"
				colvarN_Benef.DataType = DbType.String
				colvarN_Benef.MaxLength = 0
				colvarN_Benef.AutoIncrement = False
				colvarN_Benef.IsNullable = True
				colvarN_Benef.IsPrimaryKey = False
				colvarN_Benef.IsForeignKey = False
				colvarN_Benef.IsReadOnly = False
				schema.Columns.Add(colvarN_Benef)

				' Index 68, a String.
				Dim colvarNArquivoMorto As New TableSchema.TableColumn(schema)
				colvarNArquivoMorto.ColumnName = "NArquivoMorto"
				colvarNArquivoMorto.DataType = DbType.String
				colvarNArquivoMorto.MaxLength = 0
				colvarNArquivoMorto.AutoIncrement = False
				colvarNArquivoMorto.IsNullable = True
				colvarNArquivoMorto.IsPrimaryKey = False
				colvarNArquivoMorto.IsForeignKey = False
				colvarNArquivoMorto.IsReadOnly = False
				schema.Columns.Add(colvarNArquivoMorto)

				' Index 69, a DateTime.
				Dim colvarNascimento As New TableSchema.TableColumn(schema)
				colvarNascimento.ColumnName = "Nascimento"
				colvarNascimento.DataType = DbType.DateTime
				colvarNascimento.MaxLength = 0
				colvarNascimento.AutoIncrement = False
				colvarNascimento.IsNullable = True
				colvarNascimento.IsPrimaryKey = False
				colvarNascimento.IsForeignKey = False
				colvarNascimento.IsReadOnly = False
				schema.Columns.Add(colvarNascimento)

				' Index 70, an Int32.
				Dim colvarNElementosAgregado As New TableSchema.TableColumn(schema)
				colvarNElementosAgregado.ColumnName = "NElementosAgregado"
				colvarNElementosAgregado.DataType = DbType.Int32
				colvarNElementosAgregado.MaxLength = 0
				colvarNElementosAgregado.AutoIncrement = False
				colvarNElementosAgregado.IsNullable = True
				colvarNElementosAgregado.IsPrimaryKey = False
				colvarNElementosAgregado.IsForeignKey = False
				colvarNElementosAgregado.IsReadOnly = False
				schema.Columns.Add(colvarNElementosAgregado)

				' Index 71, an Int32, so it cannot hold values above 2,147,483,647. NFiscalMAE and
				' NFiscalPAI below have the same range.
				Dim colvarNFiscal As New TableSchema.TableColumn(schema)
				colvarNFiscal.ColumnName = "NFiscal"
				colvarNFiscal.DataType = DbType.Int32
				colvarNFiscal.MaxLength = 0
				colvarNFiscal.AutoIncrement = False
				colvarNFiscal.IsNullable = True
				colvarNFiscal.IsPrimaryKey = False
				colvarNFiscal.IsForeignKey = False
				colvarNFiscal.IsReadOnly = False
				schema.Columns.Add(colvarNFiscal)

				' Index 72, an Int32.
				Dim colvarNFiscalMAE As New TableSchema.TableColumn(schema)
				colvarNFiscalMAE.ColumnName = "NFiscalMAE"
				colvarNFiscalMAE.DataType = DbType.Int32
				colvarNFiscalMAE.MaxLength = 0
				colvarNFiscalMAE.AutoIncrement = False
				colvarNFiscalMAE.IsNullable = True
				colvarNFiscalMAE.IsPrimaryKey = False
				colvarNFiscalMAE.IsForeignKey = False
				colvarNFiscalMAE.IsReadOnly = False
				schema.Columns.Add(colvarNFiscalMAE)

				' Index 73, an Int32.
				Dim colvarNFiscalPAI As New TableSchema.TableColumn(schema)
				colvarNFiscalPAI.ColumnName = "NFiscalPAI"
				colvarNFiscalPAI.DataType = DbType.Int32
				colvarNFiscalPAI.MaxLength = 0
				colvarNFiscalPAI.AutoIncrement = False
				colvarNFiscalPAI.IsNullable = True
				colvarNFiscalPAI.IsPrimaryKey = False
				colvarNFiscalPAI.IsForeignKey = False
				colvarNFiscalPAI.IsReadOnly = False
				schema.Columns.Add(colvarNFiscalPAI)

				' Index 74, a String.
				Dim colvarNib As New TableSchema.TableColumn(schema)
				colvarNib.ColumnName = "Nib"
				colvarNib.DataType = DbType.String
				colvarNib.MaxLength = 0
				colvarNib.AutoIncrement = False
				colvarNib.IsNullable = True
				colvarNib.IsPrimaryKey = False
				colvarNib.IsForeignKey = False
				colvarNib.IsReadOnly = False
				schema.Columns.Add(colvarNib)

				' Index 75, a String.
				Dim colvarNome As New TableSchema.TableColumn(schema)
				colvarNome.ColumnName = "Nome"
				colvarNome.DataType = DbType.String
				colvarNome.MaxLength = 0
				colvarNome.AutoIncrement = False
				colvarNome.IsNullable = True
				colvarNome.IsPrimaryKey = False
				colvarNome.IsForeignKey = False
				colvarNome.IsReadOnly = False
				schema.Columns.Add(colvarNome)

				' Index 76, an Int32.
				Dim colvarNumeroProcesso As New TableSchema.TableColumn(schema)
				colvarNumeroProcesso.ColumnName = "NumeroProcesso"
				colvarNumeroProcesso.DataType = DbType.Int32
				colvarNumeroProcesso.MaxLength = 0
				colvarNumeroProcesso.AutoIncrement = False
				colvarNumeroProcesso.IsNullable = True
				colvarNumeroProcesso.IsPrimaryKey = False
				colvarNumeroProcesso.IsForeignKey = False
				colvarNumeroProcesso.IsReadOnly = False
				schema.Columns.Add(colvarNumeroProcesso)

				' Index 77, an Int32.
				Dim colvarNumSigo As New TableSchema.TableColumn(schema)
				colvarNumSigo.ColumnName = "NumSigo"
				colvarNumSigo.DataType = DbType.Int32
				colvarNumSigo.MaxLength = 0
				colvarNumSigo.AutoIncrement = False
				colvarNumSigo.IsNullable = True
				colvarNumSigo.IsPrimaryKey = False
				colvarNumSigo.IsForeignKey = False
				colvarNumSigo.IsReadOnly = False
				schema.Columns.Add(colvarNumSigo)

				' Index 78, a String.
				Dim colvarObserv As New TableSchema.TableColumn(schema)
				colvarObserv.ColumnName = "Observ"
				colvarObserv.DataType = DbType.String
				colvarObserv.MaxLength = 0
				colvarObserv.AutoIncrement = False
				colvarObserv.IsNullable = True
				colvarObserv.IsPrimaryKey = False
				colvarObserv.IsForeignKey = False
				colvarObserv.IsReadOnly = False
				schema.Columns.Add(colvarObserv)

				' Index 79, a String.
				Dim colvarOutroDocIdent As New TableSchema.TableColumn(schema)
				colvarOutroDocIdent.ColumnName = "OutroDocIdent"
				colvarOutroDocIdent.DataType = DbType.String
				colvarOutroDocIdent.MaxLength = 0
				colvarOutroDocIdent.AutoIncrement = False
				colvarOutroDocIdent.IsNullable = True
				colvarOutroDocIdent.IsPrimaryKey = False
				colvarOutroDocIdent.IsForeignKey = False
				colvarOutroDocIdent.IsReadOnly = False
				schema.Columns.Add(colvarOutroDocIdent)

				' Index 80, a String.
				Dim colvarPai As New TableSchema.TableColumn(schema)
				colvarPai.ColumnName = "Pai"
				colvarPai.DataType = DbType.String
				colvarPai.MaxLength = 0
				colvarPai.AutoIncrement = False
				colvarPai.IsNullable = True
				colvarPai.IsPrimaryKey = False
				colvarPai.IsForeignKey = False
				colvarPai.IsReadOnly = False
				schema.Columns.Add(colvarPai)

				' Index 81. MoradaPai is added right after Pai rather than next to MoradaMae (65),
				' and MoradaPaiColumn reads position 81 to match. Moving this block requires
				' changing that accessor too.
				Dim colvarMoradaPai As New TableSchema.TableColumn(schema)
				colvarMoradaPai.ColumnName = "MoradaPai"
				colvarMoradaPai.DataType = DbType.String
				colvarMoradaPai.MaxLength = 0
				colvarMoradaPai.AutoIncrement = False
				colvarMoradaPai.IsNullable = True
				colvarMoradaPai.IsPrimaryKey = False
				colvarMoradaPai.IsForeignKey = False
				colvarMoradaPai.IsReadOnly = False
				schema.Columns.Add(colvarMoradaPai)

				' Index 82, a String.
				Dim colvarPassaporte As New TableSchema.TableColumn(schema)
				colvarPassaporte.ColumnName = "Passaporte"
				colvarPassaporte.DataType = DbType.String
				colvarPassaporte.MaxLength = 0
				colvarPassaporte.AutoIncrement = False
				colvarPassaporte.IsNullable = True
				colvarPassaporte.IsPrimaryKey = False
				colvarPassaporte.IsForeignKey = False
				colvarPassaporte.IsReadOnly = False
				schema.Columns.Add(colvarPassaporte)

				' Index 83, a String.
				Dim colvarResidencia As New TableSchema.TableColumn(schema)
				colvarResidencia.ColumnName = "Residencia"
				colvarResidencia.DataType = DbType.String
				colvarResidencia.MaxLength = 0
				colvarResidencia.AutoIncrement = False
				colvarResidencia.IsNullable = True
				colvarResidencia.IsPrimaryKey = False
				colvarResidencia.IsForeignKey = False
				colvarResidencia.IsReadOnly = False
				schema.Columns.Add(colvarResidencia)

				' Index 84, a String with no length or value constraint in the schema.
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

				' Index 85, a String.
				Dim colvarSexoMae As New TableSchema.TableColumn(schema)
				colvarSexoMae.ColumnName = "SexoMae"
				colvarSexoMae.DataType = DbType.String
				colvarSexoMae.MaxLength = 0
				colvarSexoMae.AutoIncrement = False
				colvarSexoMae.IsNullable = True
				colvarSexoMae.IsPrimaryKey = False
				colvarSexoMae.IsForeignKey = False
				colvarSexoMae.IsReadOnly = False
				schema.Columns.Add(colvarSexoMae)

				' Index 86, a String.
				Dim colvarSexoPai As New TableSchema.TableColumn(schema)
				colvarSexoPai.ColumnName = "SexoPai"
				colvarSexoPai.DataType = DbType.String
				colvarSexoPai.MaxLength = 0
				colvarSexoPai.AutoIncrement = False
				colvarSexoPai.IsNullable = True
				colvarSexoPai.IsPrimaryKey = False
				colvarSexoPai.IsForeignKey = False
				colvarSexoPai.IsReadOnly = False
				schema.Columns.Add(colvarSexoPai)

				' Index 87, an Int32.
				Dim colvarSubsidioEntidade As New TableSchema.TableColumn(schema)
				colvarSubsidioEntidade.ColumnName = "SubsidioEntidade"
				colvarSubsidioEntidade.DataType = DbType.Int32
				colvarSubsidioEntidade.MaxLength = 0
				colvarSubsidioEntidade.AutoIncrement = False
				colvarSubsidioEntidade.IsNullable = True
				colvarSubsidioEntidade.IsPrimaryKey = False
				colvarSubsidioEntidade.IsForeignKey = False
				colvarSubsidioEntidade.IsReadOnly = False
				schema.Columns.Add(colvarSubsidioEntidade)

				' Index 88, a String.
				Dim colvarSubsidioNumero As New TableSchema.TableColumn(schema)
				colvarSubsidioNumero.ColumnName = "SubsidioNumero"
				colvarSubsidioNumero.DataType = DbType.String
				colvarSubsidioNumero.MaxLength = 0
				colvarSubsidioNumero.AutoIncrement = False
				colvarSubsidioNumero.IsNullable = True
				colvarSubsidioNumero.IsPrimaryKey = False
				colvarSubsidioNumero.IsForeignKey = False
				colvarSubsidioNumero.IsReadOnly = False
				schema.Columns.Add(colvarSubsidioNumero)

				' Index 89, a String.
				Dim colvarSwift_Bic As New TableSchema.TableColumn(schema)
				colvarSwift_Bic.ColumnName = "Swift_Bic"
				colvarSwift_Bic.DataType = DbType.String
				colvarSwift_Bic.MaxLength = 0
				colvarSwift_Bic.AutoIncrement = False
				colvarSwift_Bic.IsNullable = True
				colvarSwift_Bic.IsPrimaryKey = False
				colvarSwift_Bic.IsForeignKey = False
				colvarSwift_Bic.IsReadOnly = False
				schema.Columns.Add(colvarSwift_Bic)

				' Index 90. The upper-case name is kept exactly as the database column spells it.
				Dim colvarTELEFONE1 As New TableSchema.TableColumn(schema)
				colvarTELEFONE1.ColumnName = "TELEFONE1"
				colvarTELEFONE1.DataType = DbType.String
				colvarTELEFONE1.MaxLength = 0
				colvarTELEFONE1.AutoIncrement = False
				colvarTELEFONE1.IsNullable = True
				colvarTELEFONE1.IsPrimaryKey = False
				colvarTELEFONE1.IsForeignKey = False
				colvarTELEFONE1.IsReadOnly = False
				schema.Columns.Add(colvarTELEFONE1)

				' Index 91, a String.
				Dim colvarTELEFONE2 As New TableSchema.TableColumn(schema)
				colvarTELEFONE2.ColumnName = "TELEFONE2"
				colvarTELEFONE2.DataType = DbType.String
				colvarTELEFONE2.MaxLength = 0
				colvarTELEFONE2.AutoIncrement = False
				colvarTELEFONE2.IsNullable = True
				colvarTELEFONE2.IsPrimaryKey = False
				colvarTELEFONE2.IsForeignKey = False
				colvarTELEFONE2.IsReadOnly = False
				schema.Columns.Add(colvarTELEFONE2)

				' Index 92, a String.
				Dim colvarTELEFONE3 As New TableSchema.TableColumn(schema)
				colvarTELEFONE3.ColumnName = "TELEFONE3"
				colvarTELEFONE3.DataType = DbType.String
				colvarTELEFONE3.MaxLength = 0
				colvarTELEFONE3.AutoIncrement = False
				colvarTELEFONE3.IsNullable = True
				colvarTELEFONE3.IsPrimaryKey = False
				colvarTELEFONE3.IsForeignKey = False
				colvarTELEFONE3.IsReadOnly = False
				schema.Columns.Add(colvarTELEFONE3)

				' Index 93, a String.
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

				' Index 94, a String.
				Dim colvarTelemovel_Mae As New TableSchema.TableColumn(schema)
				colvarTelemovel_Mae.ColumnName = "Telemovel_Mae"
				colvarTelemovel_Mae.DataType = DbType.String
				colvarTelemovel_Mae.MaxLength = 0
				colvarTelemovel_Mae.AutoIncrement = False
				colvarTelemovel_Mae.IsNullable = True
				colvarTelemovel_Mae.IsPrimaryKey = False
				colvarTelemovel_Mae.IsForeignKey = False
				colvarTelemovel_Mae.IsReadOnly = False
				schema.Columns.Add(colvarTelemovel_Mae)

				' Index 95, a String.
				Dim colvarTelemovel_Pai As New TableSchema.TableColumn(schema)
				colvarTelemovel_Pai.ColumnName = "Telemovel_Pai"
				colvarTelemovel_Pai.DataType = DbType.String
				colvarTelemovel_Pai.MaxLength = 0
				colvarTelemovel_Pai.AutoIncrement = False
				colvarTelemovel_Pai.IsNullable = True
				colvarTelemovel_Pai.IsPrimaryKey = False
				colvarTelemovel_Pai.IsForeignKey = False
				colvarTelemovel_Pai.IsReadOnly = False
				schema.Columns.Add(colvarTelemovel_Pai)

				' Index 96, an Int32.
				Dim colvarTempo_Percurso As New TableSchema.TableColumn(schema)
				colvarTempo_Percurso.ColumnName = "Tempo_Percurso"
				colvarTempo_Percurso.DataType = DbType.Int32
				colvarTempo_Percurso.MaxLength = 0
				colvarTempo_Percurso.AutoIncrement = False
				colvarTempo_Percurso.IsNullable = True
				colvarTempo_Percurso.IsPrimaryKey = False
				colvarTempo_Percurso.IsForeignKey = False
				colvarTempo_Percurso.IsReadOnly = False
				schema.Columns.Add(colvarTempo_Percurso)

				' Index 97, a DateTime.
				Dim colvarValidadeDocIdent As New TableSchema.TableColumn(schema)
				colvarValidadeDocIdent.ColumnName = "ValidadeDocIdent"
				colvarValidadeDocIdent.DataType = DbType.DateTime
				colvarValidadeDocIdent.MaxLength = 0
				colvarValidadeDocIdent.AutoIncrement = False
				colvarValidadeDocIdent.IsNullable = True
				colvarValidadeDocIdent.IsPrimaryKey = False
				colvarValidadeDocIdent.IsForeignKey = False
				colvarValidadeDocIdent.IsReadOnly = False
				schema.Columns.Add(colvarValidadeDocIdent)

				' Index 98, the last column. Any column appended after it would take index 99 and
				' need a new typed accessor.
				Dim colvarNumUnicoMISI As New TableSchema.TableColumn(schema)
				colvarNumUnicoMISI.ColumnName = "NumUnicoMISI"
				colvarNumUnicoMISI.DataType = DbType.String
				colvarNumUnicoMISI.MaxLength = 0
				colvarNumUnicoMISI.AutoIncrement = False
				colvarNumUnicoMISI.IsNullable = True
				colvarNumUnicoMISI.IsPrimaryKey = False
				colvarNumUnicoMISI.IsForeignKey = False
				colvarNumUnicoMISI.IsReadOnly = False
				schema.Columns.Add(colvarNumUnicoMISI)

				' Assigned before the provider registration; from here on, Schema and every typed
				' column property read this instance.
				BaseSchema = schema
				' Registers the same schema object with the provider under "I_IdentAluno".
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("I_IdentAluno", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query each call. It is built from Schema, so no instance is needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Primary key accessor. It reads a plain Integer, matching the only non-nullable column.
		''' The XML attribute uses "Pk_IdentAluno", while the database column is "PK_IdentAluno".
		''' </summary>
		<XmlAttribute("Pk_IdentAluno")> _
		Public Property Pk_IdentAluno() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_IdentAluno)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_IdentAluno, value)
			End Set
		End Property

		''' <summary>
		''' Reads NULL as 0, so 0 is ambiguous; BiHasValue tells a missing value from a stored 0.
		''' The setter always writes an Integer.
		''' </summary>
		<XmlAttribute("Bi")> _
		Public Property Bi() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Bi)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Bi, value)
			End Set
		End Property

		''' <summary>
		''' Reading reports whether the column is non-NULL. Writing False stores NULL. Writing True
		''' stores 0 only when the column is NULL and otherwise keeps the current value.
		''' </summary>
		<XmlIgnore()> _
		Public Property BiHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Bi) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Bi)
				If Not value Then
					SetColumnValue(Columns.Bi, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Bi, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is returned as False, so False alone does not show whether a value was ever
		''' recorded; check the HasValue companion.
		''' </summary>
		<XmlAttribute("BoletimVacinasActualizado")> _
		Public Property BoletimVacinasActualizado() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.BoletimVacinasActualizado)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.BoletimVacinasActualizado, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL column stores False, which is then saved as a real value; False clears it
		''' back to NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property BoletimVacinasActualizadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.BoletimVacinasActualizado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.BoletimVacinasActualizado)
				If Not value Then
					SetColumnValue(Columns.BoletimVacinasActualizado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.BoletimVacinasActualizado, False)
				End If
			End Set
		End Property

		''' <summary>
		''' String columns skip the NULL substitution used for value types; whatever GetColumnValue
		''' returns is passed through unchanged.
		''' </summary>
		<XmlAttribute("Cedula")> _
		Public Property Cedula() As String
			Get
				Return GetColumnValue(Of String)(Columns.Cedula)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Cedula, value)
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 pattern as every nullable Int32 in this class.
		''' </summary>
		<XmlAttribute("Codigo_Deficiencia")> _
		Public Property Codigo_Deficiencia() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Deficiencia)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Codigo_Deficiencia, value)
			End Set
		End Property

		''' <summary>
		''' The only member here that can set Codigo_Deficiencia back to NULL, by assigning False.
		''' </summary>
		<XmlIgnore()> _
		Public Property Codigo_DeficienciaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Deficiencia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Deficiencia)
				If Not value Then
					SetColumnValue(Columns.Codigo_Deficiencia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Codigo_Deficiencia, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0; writing any Integer makes the column non-NULL.
		''' </summary>
		<XmlAttribute("Codigo_Nivel_Mae")> _
		Public Property Codigo_Nivel_Mae() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Nivel_Mae)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Codigo_Nivel_Mae, value)
			End Set
		End Property

		''' <summary>
		''' Setting True fills only a NULL with 0, so an existing code is preserved.
		''' </summary>
		<XmlIgnore()> _
		Public Property Codigo_Nivel_MaeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Nivel_Mae) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Nivel_Mae)
				If Not value Then
					SetColumnValue(Columns.Codigo_Nivel_Mae, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Codigo_Nivel_Mae, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Pai counterpart of Codigo_Nivel_Mae, with the same 0-for-NULL reading.
		''' </summary>
		<XmlAttribute("Codigo_Nivel_Pai")> _
		Public Property Codigo_Nivel_Pai() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Nivel_Pai)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Codigo_Nivel_Pai, value)
			End Set
		End Property

		''' <summary>
		''' Writing False stores NULL regardless of what the column held.
		''' </summary>
		<XmlIgnore()> _
		Public Property Codigo_Nivel_PaiHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Nivel_Pai) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Nivel_Pai)
				If Not value Then
					SetColumnValue(Columns.Codigo_Nivel_Pai, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Codigo_Nivel_Pai, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Codigo_Prof_Mae")> _
		Public Property Codigo_Prof_Mae() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Prof_Mae)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Codigo_Prof_Mae, value)
			End Set
		End Property

		''' <summary>
		''' Reads as True only when the stored value is non-NULL, even when that value is 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Codigo_Prof_MaeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Prof_Mae) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Prof_Mae)
				If Not value Then
					SetColumnValue(Columns.Codigo_Prof_Mae, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Codigo_Prof_Mae, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Codigo_Prof_Pai")> _
		Public Property Codigo_Prof_Pai() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Prof_Pai)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Codigo_Prof_Pai, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True fills only a NULL with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Codigo_Prof_PaiHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Prof_Pai) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Prof_Pai)
				If Not value Then
					SetColumnValue(Columns.Codigo_Prof_Pai, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Codigo_Prof_Pai, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Codigo_Socio_Mae")> _
		Public Property Codigo_Socio_Mae() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Socio_Mae)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Codigo_Socio_Mae, value)
			End Set
		End Property

		''' <summary>
		''' Companion flag for Codigo_Socio_Mae, excluded from XML like every HasValue property.
		''' </summary>
		<XmlIgnore()> _
		Public Property Codigo_Socio_MaeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Socio_Mae) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Socio_Mae)
				If Not value Then
					SetColumnValue(Columns.Codigo_Socio_Mae, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Codigo_Socio_Mae, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Codigo_Socio_Pai")> _
		Public Property Codigo_Socio_Pai() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Socio_Pai)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Codigo_Socio_Pai, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only when it is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Codigo_Socio_PaiHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Socio_Pai) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Socio_Pai)
				If Not value Then
					SetColumnValue(Columns.Codigo_Socio_Pai, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Codigo_Socio_Pai, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0; use Codigo_TransporteHasValue when 0 could be a real code.
		''' </summary>
		<XmlAttribute("Codigo_Transporte")> _
		Public Property Codigo_Transporte() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Transporte)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Codigo_Transporte, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True fills only a NULL with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Codigo_TransporteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Transporte) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Transporte)
				If Not value Then
					SetColumnValue(Columns.Codigo_Transporte, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Codigo_Transporte, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String with no NULL substitution; the same holds for the five CP properties that follow.
		''' </summary>
		<XmlAttribute("CP3Mae")> _
		Public Property CP3Mae() As String
			Get
				Return GetColumnValue(Of String)(Columns.CP3Mae)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CP3Mae, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through as stored.
		''' </summary>
		<XmlAttribute("CP3Pai")> _
		Public Property CP3Pai() As String
			Get
				Return GetColumnValue(Of String)(Columns.CP3Pai)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CP3Pai, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through as stored.
		''' </summary>
		<XmlAttribute("CP4Mae")> _
		Public Property CP4Mae() As String
			Get
				Return GetColumnValue(Of String)(Columns.CP4Mae)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CP4Mae, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through as stored.
		''' </summary>
		<XmlAttribute("CP4Pai")> _
		Public Property CP4Pai() As String
			Get
				Return GetColumnValue(Of String)(Columns.CP4Pai)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CP4Pai, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through as stored.
		''' </summary>
		<XmlAttribute("CPLocalidadeMae")> _
		Public Property CPLocalidadeMae() As String
			Get
				Return GetColumnValue(Of String)(Columns.CPLocalidadeMae)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CPLocalidadeMae, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through as stored.
		''' </summary>
		<XmlAttribute("CPLocalidadePai")> _
		Public Property CPLocalidadePai() As String
			Get
				Return GetColumnValue(Of String)(Columns.CPLocalidadePai)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CPLocalidadePai, value)
			End Set
		End Property

		''' <summary>
		''' A NULL date comes back as 1 January 1900, so a stored date of exactly 1900-01-01 looks
		''' the same as no value; Data_AltHasValue separates the two. The setter cannot store NULL.
		''' </summary>
		<XmlAttribute("Data_Alt")> _
		Public Property Data_Alt() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Alt)
				If columnValue Is Nothing Then
					' The 1900-01-01 fallback is the same value that Data_AltHasValue writes, so
					' the two members agree on what "empty" means.
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data_Alt, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL column stores 1900-01-01, which the database then holds as a real date;
		''' False writes NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Data_AltHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Alt) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Alt)
				If Not value Then
					SetColumnValue(Columns.Data_Alt, Nothing)
				ElseIf columnValue Is Nothing Then
					' Fills the column only if it was NULL, so an existing date such as 2020-03-15
					' is kept.
					SetColumnValue(Columns.Data_Alt, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Same 1900-01-01 fallback for NULL.
		''' </summary>
		<XmlAttribute("Data_Bi")> _
		Public Property Data_Bi() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Bi)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data_Bi, value)
			End Set
		End Property

		''' <summary>
		''' True fills a NULL with 1900-01-01; False stores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Data_BiHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Bi) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Bi)
				If Not value Then
					SetColumnValue(Columns.Data_Bi, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data_Bi, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Same 1900-01-01 fallback for NULL.
		''' </summary>
		<XmlAttribute("DataNascimento_Mae")> _
		Public Property DataNascimento_Mae() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNascimento_Mae)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataNascimento_Mae, value)
			End Set
		End Property

		''' <summary>
		''' True fills a NULL with 1900-01-01; False stores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataNascimento_MaeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNascimento_Mae) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNascimento_Mae)
				If Not value Then
					SetColumnValue(Columns.DataNascimento_Mae, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataNascimento_Mae, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Same 1900-01-01 fallback for NULL.
		''' </summary>
		<XmlAttribute("DataNascimento_Pai")> _
		Public Property DataNascimento_Pai() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNascimento_Pai)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataNascimento_Pai, value)
			End Set
		End Property

		''' <summary>
		''' True fills a NULL with 1900-01-01; False stores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataNascimento_PaiHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNascimento_Pai) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNascimento_Pai)
				If Not value Then
					SetColumnValue(Columns.DataNascimento_Pai, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataNascimento_Pai, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL is returned as 1 January 1900, a date far in the past, so code comparing it with
		''' today should check DataProximaVacinaHasValue first.
		''' </summary>
		<XmlAttribute("DataProximaVacina")> _
		Public Property DataProximaVacina() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataProximaVacina)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataProximaVacina, value)
			End Set
		End Property

		''' <summary>
		''' True fills a NULL with 1900-01-01; False stores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataProximaVacinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataProximaVacina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataProximaVacina)
				If Not value Then
					SetColumnValue(Columns.DataProximaVacina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataProximaVacina, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as False.
		''' </summary>
		<XmlAttribute("Deslocado")> _
		Public Property Deslocado() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Deslocado)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Deslocado, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL stores False; False clears the column.
		''' </summary>
		<XmlIgnore()> _
		Public Property DeslocadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Deslocado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Deslocado)
				If Not value Then
					SetColumnValue(Columns.Deslocado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Deslocado, False)
				End If
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("DocIdent_Mae")> _
		Public Property DocIdent_Mae() As String
			Get
				Return GetColumnValue(Of String)(Columns.DocIdent_Mae)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DocIdent_Mae, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("DocIdent_Pai")> _
		Public Property DocIdent_Pai() As String
			Get
				Return GetColumnValue(Of String)(Columns.DocIdent_Pai)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DocIdent_Pai, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged, with no validation of its content.
		''' </summary>
		<XmlAttribute("Email")> _
		Public Property Email() As String
			Get
				Return GetColumnValue(Of String)(Columns.Email)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Email, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("Email_Mae")> _
		Public Property Email_Mae() As String
			Get
				Return GetColumnValue(Of String)(Columns.Email_Mae)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Email_Mae, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("Email_Pai")> _
		Public Property Email_Pai() As String
			Get
				Return GetColumnValue(Of String)(Columns.Email_Pai)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Email_Pai, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("EmailInstitucional")> _
		Public Property EmailInstitucional() As String
			Get
				Return GetColumnValue(Of String)(Columns.EmailInstitucional)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EmailInstitucional, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("EntidadeEmpregadoraMae")> _
		Public Property EntidadeEmpregadoraMae() As String
			Get
				Return GetColumnValue(Of String)(Columns.EntidadeEmpregadoraMae)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EntidadeEmpregadoraMae, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("EntidadeEmpregadoraPai")> _
		Public Property EntidadeEmpregadoraPai() As String
			Get
				Return GetColumnValue(Of String)(Columns.EntidadeEmpregadoraPai)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EntidadeEmpregadoraPai, value)
			End Set
		End Property

		''' <summary>
		''' NULL is read as False, the same as a stored False; Falecido_MaeHasValue distinguishes
		''' them.
		''' </summary>
		<XmlAttribute("Falecido_Mae")> _
		Public Property Falecido_Mae() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Falecido_Mae)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Falecido_Mae, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL writes False; False clears the column.
		''' </summary>
		<XmlIgnore()> _
		Public Property Falecido_MaeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Falecido_Mae) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Falecido_Mae)
				If Not value Then
					SetColumnValue(Columns.Falecido_Mae, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Falecido_Mae, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as False, the same as a stored False.
		''' </summary>
		<XmlAttribute("Falecido_Pai")> _
		Public Property Falecido_Pai() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Falecido_Pai)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Falecido_Pai, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL writes False; False clears the column.
		''' </summary>
		<XmlIgnore()> _
		Public Property Falecido_PaiHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Falecido_Pai) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Falecido_Pai)
				If Not value Then
					SetColumnValue(Columns.Falecido_Pai, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Falecido_Pai, False)
				End If
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("Fax")> _
		Public Property Fax() As String
			Get
				Return GetColumnValue(Of String)(Columns.Fax)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Fax, value)
			End Set
		End Property

		''' <summary>
		''' Integer property, although it sits among Boolean-looking columns; NULL is read as 0.
		''' </summary>
		<XmlAttribute("FilhoAntigoAluno")> _
		Public Property FilhoAntigoAluno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FilhoAntigoAluno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FilhoAntigoAluno, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True fills only a NULL with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property FilhoAntigoAlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FilhoAntigoAluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FilhoAntigoAluno)
				If Not value Then
					SetColumnValue(Columns.FilhoAntigoAluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FilhoAntigoAluno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Foreign key to D_Aluno. NULL is read as 0, so a 0 here may mean no link; check
		''' Fk_AlunoHasValue before using it as a key.
		''' </summary>
		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Aluno, value)
			End Set
		End Property

		''' <summary>
		''' Writing False is the only way through this class to detach the row from D_Aluno.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Foreign key to D_Escola, read with the same 0-for-NULL rule.
		''' </summary>
		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL writes 0, which is then saved as a key value; False stores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as False.
		''' </summary>
		<XmlAttribute("Fotografia")> _
		Public Property Fotografia() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Fotografia)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Fotografia, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL stores False; False clears the column.
		''' </summary>
		<XmlIgnore()> _
		Public Property FotografiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Fotografia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Fotografia)
				If Not value Then
					SetColumnValue(Columns.Fotografia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fotografia, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Same 1900-01-01 fallback as Data_Alt, although the column is separate and kept at index
		''' 39.
		''' </summary>
		<XmlAttribute("Hora_Alt")> _
		Public Property Hora_Alt() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Hora_Alt)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Hora_Alt, value)
			End Set
		End Property

		''' <summary>
		''' True fills a NULL with 1900-01-01; False stores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Hora_AltHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Hora_Alt) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Hora_Alt)
				If Not value Then
					SetColumnValue(Columns.Hora_Alt, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Hora_Alt, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("Iban")> _
		Public Property Iban() As String
			Get
				Return GetColumnValue(Of String)(Columns.Iban)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Iban, value)
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Id_Arquivo")> _
		Public Property Id_Arquivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Arquivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Arquivo, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_ArquivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Arquivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Arquivo)
				If Not value Then
					SetColumnValue(Columns.Id_Arquivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Arquivo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Id_Codigo_Postal")> _
		Public Property Id_Codigo_Postal() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Codigo_Postal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Codigo_Postal, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_Codigo_PostalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Codigo_Postal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Codigo_Postal)
				If Not value Then
					SetColumnValue(Columns.Id_Codigo_Postal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Codigo_Postal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Id_Freguesia_Residencia")> _
		Public Property Id_Freguesia_Residencia() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Freguesia_Residencia)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Freguesia_Residencia, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_Freguesia_ResidenciaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Freguesia_Residencia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Freguesia_Residencia)
				If Not value Then
					SetColumnValue(Columns.Id_Freguesia_Residencia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Freguesia_Residencia, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Id_GrupoCultural")> _
		Public Property Id_GrupoCultural() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_GrupoCultural)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_GrupoCultural, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_GrupoCulturalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_GrupoCultural) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_GrupoCultural)
				If Not value Then
					SetColumnValue(Columns.Id_GrupoCultural, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_GrupoCultural, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Unlike the neighbouring Id_ properties this is a String, so it has no HasValue companion
		''' and no 0 fallback.
		''' </summary>
		<XmlAttribute("Id_Igefe")> _
		Public Property Id_Igefe() As String
			Get
				Return GetColumnValue(Of String)(Columns.Id_Igefe)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Id_Igefe, value)
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Id_Nacionalidade")> _
		Public Property Id_Nacionalidade() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Nacionalidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Nacionalidade, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_NacionalidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Nacionalidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Nacionalidade)
				If Not value Then
					SetColumnValue(Columns.Id_Nacionalidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Nacionalidade, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Id_Nacionalidade_Mae")> _
		Public Property Id_Nacionalidade_Mae() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Nacionalidade_Mae)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Nacionalidade_Mae, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_Nacionalidade_MaeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Nacionalidade_Mae) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Nacionalidade_Mae)
				If Not value Then
					SetColumnValue(Columns.Id_Nacionalidade_Mae, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Nacionalidade_Mae, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Id_Nacionalidade_Pai")> _
		Public Property Id_Nacionalidade_Pai() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Nacionalidade_Pai)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Nacionalidade_Pai, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_Nacionalidade_PaiHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Nacionalidade_Pai) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Nacionalidade_Pai)
				If Not value Then
					SetColumnValue(Columns.Id_Nacionalidade_Pai, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Nacionalidade_Pai, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Id_Naturalidade")> _
		Public Property Id_Naturalidade() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Naturalidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Naturalidade, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_NaturalidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Naturalidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Naturalidade)
				If Not value Then
					SetColumnValue(Columns.Id_Naturalidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Naturalidade, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Id_Naturalidade_Mae")> _
		Public Property Id_Naturalidade_Mae() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Naturalidade_Mae)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Naturalidade_Mae, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_Naturalidade_MaeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Naturalidade_Mae) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Naturalidade_Mae)
				If Not value Then
					SetColumnValue(Columns.Id_Naturalidade_Mae, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Naturalidade_Mae, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Id_Naturalidade_Pai")> _
		Public Property Id_Naturalidade_Pai() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Naturalidade_Pai)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Naturalidade_Pai, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_Naturalidade_PaiHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Naturalidade_Pai) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Naturalidade_Pai)
				If Not value Then
					SetColumnValue(Columns.Id_Naturalidade_Pai, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Naturalidade_Pai, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Id_NaturalidadePais")> _
		Public Property Id_NaturalidadePais() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_NaturalidadePais)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_NaturalidadePais, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_NaturalidadePaisHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_NaturalidadePais) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_NaturalidadePais)
				If Not value Then
					SetColumnValue(Columns.Id_NaturalidadePais, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_NaturalidadePais, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Id_PaisEmissorDoc")> _
		Public Property Id_PaisEmissorDoc() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_PaisEmissorDoc)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_PaisEmissorDoc, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_PaisEmissorDocHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_PaisEmissorDoc) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_PaisEmissorDoc)
				If Not value Then
					SetColumnValue(Columns.Id_PaisEmissorDoc, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_PaisEmissorDoc, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Id_PaisEmissorDoc_Mae")> _
		Public Property Id_PaisEmissorDoc_Mae() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_PaisEmissorDoc_Mae)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_PaisEmissorDoc_Mae, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_PaisEmissorDoc_MaeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_PaisEmissorDoc_Mae) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_PaisEmissorDoc_Mae)
				If Not value Then
					SetColumnValue(Columns.Id_PaisEmissorDoc_Mae, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_PaisEmissorDoc_Mae, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Id_PaisEmissorDoc_Pai")> _
		Public Property Id_PaisEmissorDoc_Pai() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_PaisEmissorDoc_Pai)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_PaisEmissorDoc_Pai, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_PaisEmissorDoc_PaiHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_PaisEmissorDoc_Pai) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_PaisEmissorDoc_Pai)
				If Not value Then
					SetColumnValue(Columns.Id_PaisEmissorDoc_Pai, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_PaisEmissorDoc_Pai, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Id_Posto")> _
		Public Property Id_Posto() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Posto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Posto, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_PostoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Posto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Posto)
				If Not value Then
					SetColumnValue(Columns.Id_Posto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Posto, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Id_Servico_Social")> _
		Public Property Id_Servico_Social() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Servico_Social)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Servico_Social, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_Servico_SocialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Servico_Social) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Servico_Social)
				If Not value Then
					SetColumnValue(Columns.Id_Servico_Social, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Servico_Social, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Id_SituacaoEmp_Mae")> _
		Public Property Id_SituacaoEmp_Mae() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_SituacaoEmp_Mae)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_SituacaoEmp_Mae, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_SituacaoEmp_MaeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_SituacaoEmp_Mae) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_SituacaoEmp_Mae)
				If Not value Then
					SetColumnValue(Columns.Id_SituacaoEmp_Mae, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_SituacaoEmp_Mae, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Id_SituacaoEmp_Pai")> _
		Public Property Id_SituacaoEmp_Pai() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_SituacaoEmp_Pai)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_SituacaoEmp_Pai, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_SituacaoEmp_PaiHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_SituacaoEmp_Pai) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_SituacaoEmp_Pai)
				If Not value Then
					SetColumnValue(Columns.Id_SituacaoEmp_Pai, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_SituacaoEmp_Pai, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Id_TipoDocIdent")> _
		Public Property Id_TipoDocIdent() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_TipoDocIdent)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_TipoDocIdent, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_TipoDocIdentHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_TipoDocIdent) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_TipoDocIdent)
				If Not value Then
					SetColumnValue(Columns.Id_TipoDocIdent, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_TipoDocIdent, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Id_Utilizador")> _
		Public Property Id_Utilizador() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Utilizador)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Utilizador, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_UtilizadorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Utilizador) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Utilizador)
				If Not value Then
					SetColumnValue(Columns.Id_Utilizador, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Utilizador, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0. The property and constant keep the database spelling without an
		''' underscore.
		''' </summary>
		<XmlAttribute("IdTipoDocMae")> _
		Public Property IdTipoDocMae() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdTipoDocMae)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IdTipoDocMae, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property IdTipoDocMaeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IdTipoDocMae) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdTipoDocMae)
				If Not value Then
					SetColumnValue(Columns.IdTipoDocMae, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IdTipoDocMae, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("IdTipoDocPai")> _
		Public Property IdTipoDocPai() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdTipoDocPai)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IdTipoDocPai, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property IdTipoDocPaiHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IdTipoDocPai) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdTipoDocPai)
				If Not value Then
					SetColumnValue(Columns.IdTipoDocPai, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IdTipoDocPai, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("Mae")> _
		Public Property Mae() As String
			Get
				Return GetColumnValue(Of String)(Columns.Mae)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Mae, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("MoradaMae")> _
		Public Property MoradaMae() As String
			Get
				Return GetColumnValue(Of String)(Columns.MoradaMae)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MoradaMae, value)
			End Set
		End Property

		''' <summary>
		''' A NULL is returned as 1900-01-01. The setter stores exactly the value given, so nothing
		''' in this property updates it automatically.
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
		''' True fills a NULL with 1900-01-01; False stores NULL.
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
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("N_Benef")> _
		Public Property N_Benef() As String
			Get
				Return GetColumnValue(Of String)(Columns.N_Benef)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.N_Benef, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("NArquivoMorto")> _
		Public Property NArquivoMorto() As String
			Get
				Return GetColumnValue(Of String)(Columns.NArquivoMorto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NArquivoMorto, value)
			End Set
		End Property

		''' <summary>
		''' A NULL is read as 1900-01-01. Any age worked out from it without checking
		''' NascimentoHasValue would be counted from that date.
		''' </summary>
		<XmlAttribute("Nascimento")> _
		Public Property Nascimento() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Nascimento)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Nascimento, value)
			End Set
		End Property

		''' <summary>
		''' True fills a NULL with 1900-01-01; False stores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property NascimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Nascimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Nascimento)
				If Not value Then
					SetColumnValue(Columns.Nascimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nascimento, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0, the same as a stored count of zero.
		''' </summary>
		<XmlAttribute("NElementosAgregado")> _
		Public Property NElementosAgregado() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NElementosAgregado)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NElementosAgregado, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property NElementosAgregadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NElementosAgregado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NElementosAgregado)
				If Not value Then
					SetColumnValue(Columns.NElementosAgregado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NElementosAgregado, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0. The setter takes an Integer, so the value is limited to the Int32
		''' range.
		''' </summary>
		<XmlAttribute("NFiscal")> _
		Public Property NFiscal() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NFiscal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NFiscal, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property NFiscalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NFiscal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NFiscal)
				If Not value Then
					SetColumnValue(Columns.NFiscal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NFiscal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("NFiscalMAE")> _
		Public Property NFiscalMAE() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NFiscalMAE)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NFiscalMAE, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property NFiscalMAEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NFiscalMAE) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NFiscalMAE)
				If Not value Then
					SetColumnValue(Columns.NFiscalMAE, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NFiscalMAE, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("NFiscalPAI")> _
		Public Property NFiscalPAI() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NFiscalPAI)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NFiscalPAI, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property NFiscalPAIHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NFiscalPAI) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NFiscalPAI)
				If Not value Then
					SetColumnValue(Columns.NFiscalPAI, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NFiscalPAI, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("Nib")> _
		Public Property Nib() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nib)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nib, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("Nome")> _
		Public Property Nome() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome, value)
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("NumeroProcesso")> _
		Public Property NumeroProcesso() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroProcesso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroProcesso, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroProcessoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroProcesso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroProcesso)
				If Not value Then
					SetColumnValue(Columns.NumeroProcesso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroProcesso, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("NumSigo")> _
		Public Property NumSigo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumSigo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumSigo, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumSigoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumSigo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumSigo)
				If Not value Then
					SetColumnValue(Columns.NumSigo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumSigo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("Observ")> _
		Public Property Observ() As String
			Get
				Return GetColumnValue(Of String)(Columns.Observ)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observ, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("OutroDocIdent")> _
		Public Property OutroDocIdent() As String
			Get
				Return GetColumnValue(Of String)(Columns.OutroDocIdent)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.OutroDocIdent, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("Pai")> _
		Public Property Pai() As String
			Get
				Return GetColumnValue(Of String)(Columns.Pai)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Pai, value)
			End Set
		End Property

		''' <summary>
		''' Maps to column index 81, not next to MoradaMae. Access by name is unaffected; only
		''' MoradaPaiColumn depends on the position.
		''' </summary>
		<XmlAttribute("MoradaPai")> _
		Public Property MoradaPai() As String
			Get
				Return GetColumnValue(Of String)(Columns.MoradaPai)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MoradaPai, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("Passaporte")> _
		Public Property Passaporte() As String
			Get
				Return GetColumnValue(Of String)(Columns.Passaporte)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Passaporte, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("Residencia")> _
		Public Property Residencia() As String
			Get
				Return GetColumnValue(Of String)(Columns.Residencia)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Residencia, value)
			End Set
		End Property

		''' <summary>
		''' String; no set of allowed values is enforced here.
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
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("SexoMae")> _
		Public Property SexoMae() As String
			Get
				Return GetColumnValue(Of String)(Columns.SexoMae)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SexoMae, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("SexoPai")> _
		Public Property SexoPai() As String
			Get
				Return GetColumnValue(Of String)(Columns.SexoPai)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SexoPai, value)
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("SubsidioEntidade")> _
		Public Property SubsidioEntidade() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SubsidioEntidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.SubsidioEntidade, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property SubsidioEntidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.SubsidioEntidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SubsidioEntidade)
				If Not value Then
					SetColumnValue(Columns.SubsidioEntidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SubsidioEntidade, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String, although its neighbour SubsidioEntidade is an Integer.
		''' </summary>
		<XmlAttribute("SubsidioNumero")> _
		Public Property SubsidioNumero() As String
			Get
				Return GetColumnValue(Of String)(Columns.SubsidioNumero)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SubsidioNumero, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("Swift_Bic")> _
		Public Property Swift_Bic() As String
			Get
				Return GetColumnValue(Of String)(Columns.Swift_Bic)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Swift_Bic, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("TELEFONE1")> _
		Public Property TELEFONE1() As String
			Get
				Return GetColumnValue(Of String)(Columns.TELEFONE1)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TELEFONE1, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("TELEFONE2")> _
		Public Property TELEFONE2() As String
			Get
				Return GetColumnValue(Of String)(Columns.TELEFONE2)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TELEFONE2, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("TELEFONE3")> _
		Public Property TELEFONE3() As String
			Get
				Return GetColumnValue(Of String)(Columns.TELEFONE3)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TELEFONE3, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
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
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("Telemovel_Mae")> _
		Public Property Telemovel_Mae() As String
			Get
				Return GetColumnValue(Of String)(Columns.Telemovel_Mae)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Telemovel_Mae, value)
			End Set
		End Property

		''' <summary>
		''' String, passed through unchanged.
		''' </summary>
		<XmlAttribute("Telemovel_Pai")> _
		Public Property Telemovel_Pai() As String
			Get
				Return GetColumnValue(Of String)(Columns.Telemovel_Pai)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Telemovel_Pai, value)
			End Set
		End Property

		''' <summary>
		''' NULL is read as 0.
		''' </summary>
		<XmlAttribute("Tempo_Percurso")> _
		Public Property Tempo_Percurso() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tempo_Percurso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Tempo_Percurso, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Tempo_PercursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Tempo_Percurso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tempo_Percurso)
				If Not value Then
					SetColumnValue(Columns.Tempo_Percurso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Tempo_Percurso, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL is returned as 1900-01-01, a date long past. Any expiry check against today would
		''' see it as expired unless ValidadeDocIdentHasValue is checked first.
		''' </summary>
		<XmlAttribute("ValidadeDocIdent")> _
		Public Property ValidadeDocIdent() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ValidadeDocIdent)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ValidadeDocIdent, value)
			End Set
		End Property

		''' <summary>
		''' True fills a NULL with 1900-01-01; False stores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValidadeDocIdentHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ValidadeDocIdent) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ValidadeDocIdent)
				If Not value Then
					SetColumnValue(Columns.ValidadeDocIdent, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValidadeDocIdent, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' The last property; a String, passed through unchanged.
		''' </summary>
		<XmlAttribute("NumUnicoMISI")> _
		Public Property NumUnicoMISI() As String
			Get
				Return GetColumnValue(Of String)(Columns.NumUnicoMISI)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumUnicoMISI, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed accessor returns the column at a fixed position that must equal the Add order
		''' in GetTableSchema. Indexes run from 0 here to 98 at NumUnicoMISIColumn.
		''' </summary>
		Public Shared ReadOnly Property Pk_IdentAlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property BiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property BoletimVacinasActualizadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CedulaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Codigo_DeficienciaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Codigo_Nivel_MaeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Codigo_Nivel_PaiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Codigo_Prof_MaeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Codigo_Prof_PaiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Codigo_Socio_MaeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Codigo_Socio_PaiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Codigo_TransporteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property CP3MaeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property CP3PaiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property CP4MaeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property CP4PaiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property CPLocalidadeMaeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property CPLocalidadePaiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		''' <summary>
		''' Position 18 starts the DateTime block, running through DataProximaVacinaColumn at 22.
		''' </summary>
		Public Shared ReadOnly Property Data_AltColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property Data_BiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property DataNascimento_MaeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property DataNascimento_PaiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property DataProximaVacinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		Public Shared ReadOnly Property DeslocadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		Public Shared ReadOnly Property DocIdent_MaeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		Public Shared ReadOnly Property DocIdent_PaiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		Public Shared ReadOnly Property EmailColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		Public Shared ReadOnly Property Email_MaeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property

		Public Shared ReadOnly Property Email_PaiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		Public Shared ReadOnly Property EmailInstitucionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property

		Public Shared ReadOnly Property EntidadeEmpregadoraMaeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(30)
			End Get
		End Property

		Public Shared ReadOnly Property EntidadeEmpregadoraPaiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(31)
			End Get
		End Property

		Public Shared ReadOnly Property Falecido_MaeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(32)
			End Get
		End Property

		Public Shared ReadOnly Property Falecido_PaiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(33)
			End Get
		End Property

		Public Shared ReadOnly Property FaxColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(34)
			End Get
		End Property

		Public Shared ReadOnly Property FilhoAntigoAlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(35)
			End Get
		End Property

		''' <summary>
		''' Position 36 holds one of the two foreign key columns; Fk_EscolaColumn follows at 37.
		''' </summary>
		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(36)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(37)
			End Get
		End Property

		Public Shared ReadOnly Property FotografiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(38)
			End Get
		End Property

		Public Shared ReadOnly Property Hora_AltColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(39)
			End Get
		End Property

		Public Shared ReadOnly Property IbanColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(40)
			End Get
		End Property

		Public Shared ReadOnly Property Id_ArquivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(41)
			End Get
		End Property

		Public Shared ReadOnly Property Id_Codigo_PostalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(42)
			End Get
		End Property

		Public Shared ReadOnly Property Id_Freguesia_ResidenciaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(43)
			End Get
		End Property

		Public Shared ReadOnly Property Id_GrupoCulturalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(44)
			End Get
		End Property

		''' <summary>
		''' Position 45 is the String column among the Id_ integers.
		''' </summary>
		Public Shared ReadOnly Property Id_IgefeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(45)
			End Get
		End Property

		Public Shared ReadOnly Property Id_NacionalidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(46)
			End Get
		End Property

		Public Shared ReadOnly Property Id_Nacionalidade_MaeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(47)
			End Get
		End Property

		Public Shared ReadOnly Property Id_Nacionalidade_PaiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(48)
			End Get
		End Property

		Public Shared ReadOnly Property Id_NaturalidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(49)
			End Get
		End Property

		Public Shared ReadOnly Property Id_Naturalidade_MaeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(50)
			End Get
		End Property

		Public Shared ReadOnly Property Id_Naturalidade_PaiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(51)
			End Get
		End Property

		Public Shared ReadOnly Property Id_NaturalidadePaisColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(52)
			End Get
		End Property

		Public Shared ReadOnly Property Id_PaisEmissorDocColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(53)
			End Get
		End Property

		Public Shared ReadOnly Property Id_PaisEmissorDoc_MaeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(54)
			End Get
		End Property

		Public Shared ReadOnly Property Id_PaisEmissorDoc_PaiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(55)
			End Get
		End Property

		Public Shared ReadOnly Property Id_PostoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(56)
			End Get
		End Property

		Public Shared ReadOnly Property Id_Servico_SocialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(57)
			End Get
		End Property

		Public Shared ReadOnly Property Id_SituacaoEmp_MaeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(58)
			End Get
		End Property

		Public Shared ReadOnly Property Id_SituacaoEmp_PaiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(59)
			End Get
		End Property

		Public Shared ReadOnly Property Id_TipoDocIdentColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(60)
			End Get
		End Property

		Public Shared ReadOnly Property Id_UtilizadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(61)
			End Get
		End Property

		Public Shared ReadOnly Property IdTipoDocMaeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(62)
			End Get
		End Property

		Public Shared ReadOnly Property IdTipoDocPaiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(63)
			End Get
		End Property

		Public Shared ReadOnly Property MaeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(64)
			End Get
		End Property

		Public Shared ReadOnly Property MoradaMaeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(65)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(66)
			End Get
		End Property

		Public Shared ReadOnly Property N_BenefColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(67)
			End Get
		End Property

		Public Shared ReadOnly Property NArquivoMortoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(68)
			End Get
		End Property

		Public Shared ReadOnly Property NascimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(69)
			End Get
		End Property

		Public Shared ReadOnly Property NElementosAgregadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(70)
			End Get
		End Property

		Public Shared ReadOnly Property NFiscalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(71)
			End Get
		End Property

		Public Shared ReadOnly Property NFiscalMAEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(72)
			End Get
		End Property

		Public Shared ReadOnly Property NFiscalPAIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(73)
			End Get
		End Property

		Public Shared ReadOnly Property NibColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(74)
			End Get
		End Property

		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(75)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroProcessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(76)
			End Get
		End Property

		Public Shared ReadOnly Property NumSigoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(77)
			End Get
		End Property

		Public Shared ReadOnly Property ObservColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(78)
			End Get
		End Property

		Public Shared ReadOnly Property OutroDocIdentColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(79)
			End Get
		End Property

		Public Shared ReadOnly Property PaiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(80)
			End Get
		End Property

		''' <summary>
		''' Position 81 follows Pai at 80, because MoradaPai is added right after Pai rather than
		''' next to MoradaMae at 65.
		''' </summary>
		Public Shared ReadOnly Property MoradaPaiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(81)
			End Get
		End Property

		Public Shared ReadOnly Property PassaporteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(82)
			End Get
		End Property

		Public Shared ReadOnly Property ResidenciaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(83)
			End Get
		End Property

		Public Shared ReadOnly Property SexoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(84)
			End Get
		End Property

		Public Shared ReadOnly Property SexoMaeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(85)
			End Get
		End Property

		Public Shared ReadOnly Property SexoPaiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(86)
			End Get
		End Property

		Public Shared ReadOnly Property SubsidioEntidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(87)
			End Get
		End Property

		Public Shared ReadOnly Property SubsidioNumeroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(88)
			End Get
		End Property

		Public Shared ReadOnly Property Swift_BicColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(89)
			End Get
		End Property

		Public Shared ReadOnly Property TELEFONE1Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(90)
			End Get
		End Property

		Public Shared ReadOnly Property TELEFONE2Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(91)
			End Get
		End Property

		Public Shared ReadOnly Property TELEFONE3Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(92)
			End Get
		End Property

		Public Shared ReadOnly Property TelemovelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(93)
			End Get
		End Property

		Public Shared ReadOnly Property Telemovel_MaeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(94)
			End Get
		End Property

		Public Shared ReadOnly Property Telemovel_PaiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(95)
			End Get
		End Property

		Public Shared ReadOnly Property Tempo_PercursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(96)
			End Get
		End Property

		Public Shared ReadOnly Property ValidadeDocIdentColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(97)
			End Get
		End Property

		''' <summary>
		''' Position 98 is the last entry; the collection holds 99 columns.
		''' </summary>
		Public Shared ReadOnly Property NumUnicoMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(98)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names used by every property. Most match the property names, but the
		''' foreign keys differ in casing: Fk_Aluno holds "FK_Aluno".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB Structure must declare at least one instance member. Every other member here is
			''' Shared, so this field satisfies that rule.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_IdentAluno As String = "PK_IdentAluno"
			Public Shared Bi As String = "Bi"
			Public Shared BoletimVacinasActualizado As String = "BoletimVacinasActualizado"
			Public Shared Cedula As String = "Cedula"
			Public Shared Codigo_Deficiencia As String = "Codigo_Deficiencia"
			Public Shared Codigo_Nivel_Mae As String = "Codigo_Nivel_Mae"
			Public Shared Codigo_Nivel_Pai As String = "Codigo_Nivel_Pai"
			Public Shared Codigo_Prof_Mae As String = "Codigo_Prof_Mae"
			Public Shared Codigo_Prof_Pai As String = "Codigo_Prof_Pai"
			Public Shared Codigo_Socio_Mae As String = "Codigo_Socio_Mae"
			Public Shared Codigo_Socio_Pai As String = "Codigo_Socio_Pai"
			Public Shared Codigo_Transporte As String = "Codigo_Transporte"
			Public Shared CP3Mae As String = "CP3Mae"
			Public Shared CP3Pai As String = "CP3Pai"
			Public Shared CP4Mae As String = "CP4Mae"
			Public Shared CP4Pai As String = "CP4Pai"
			Public Shared CPLocalidadeMae As String = "CPLocalidadeMae"
			Public Shared CPLocalidadePai As String = "CPLocalidadePai"
			Public Shared Data_Alt As String = "Data_Alt"
			Public Shared Data_Bi As String = "Data_Bi"
			Public Shared DataNascimento_Mae As String = "DataNascimento_Mae"
			Public Shared DataNascimento_Pai As String = "DataNascimento_Pai"
			Public Shared DataProximaVacina As String = "DataProximaVacina"
			Public Shared Deslocado As String = "Deslocado"
			Public Shared DocIdent_Mae As String = "DocIdent_Mae"
			Public Shared DocIdent_Pai As String = "DocIdent_Pai"
			Public Shared Email As String = "Email"
			Public Shared Email_Mae As String = "Email_Mae"
			Public Shared Email_Pai As String = "Email_Pai"
			Public Shared EmailInstitucional As String = "EmailInstitucional"
			Public Shared EntidadeEmpregadoraMae As String = "EntidadeEmpregadoraMae"
			Public Shared EntidadeEmpregadoraPai As String = "EntidadeEmpregadoraPai"
			Public Shared Falecido_Mae As String = "Falecido_Mae"
			Public Shared Falecido_Pai As String = "Falecido_Pai"
			Public Shared Fax As String = "Fax"
			Public Shared FilhoAntigoAluno As String = "FilhoAntigoAluno"
			''' <summary>
			''' The value uses the database casing "FK_Aluno", while the property and XML attribute
			''' use "Fk_Aluno".
			''' </summary>
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fotografia As String = "Fotografia"
			Public Shared Hora_Alt As String = "Hora_Alt"
			Public Shared Iban As String = "Iban"
			Public Shared Id_Arquivo As String = "Id_Arquivo"
			Public Shared Id_Codigo_Postal As String = "Id_Codigo_Postal"
			Public Shared Id_Freguesia_Residencia As String = "Id_Freguesia_Residencia"
			Public Shared Id_GrupoCultural As String = "Id_GrupoCultural"
			Public Shared Id_Igefe As String = "Id_Igefe"
			Public Shared Id_Nacionalidade As String = "Id_Nacionalidade"
			Public Shared Id_Nacionalidade_Mae As String = "Id_Nacionalidade_Mae"
			Public Shared Id_Nacionalidade_Pai As String = "Id_Nacionalidade_Pai"
			Public Shared Id_Naturalidade As String = "Id_Naturalidade"
			Public Shared Id_Naturalidade_Mae As String = "Id_Naturalidade_Mae"
			Public Shared Id_Naturalidade_Pai As String = "Id_Naturalidade_Pai"
			Public Shared Id_NaturalidadePais As String = "Id_NaturalidadePais"
			Public Shared Id_PaisEmissorDoc As String = "Id_PaisEmissorDoc"
			Public Shared Id_PaisEmissorDoc_Mae As String = "Id_PaisEmissorDoc_Mae"
			Public Shared Id_PaisEmissorDoc_Pai As String = "Id_PaisEmissorDoc_Pai"
			Public Shared Id_Posto As String = "Id_Posto"
			Public Shared Id_Servico_Social As String = "Id_Servico_Social"
			Public Shared Id_SituacaoEmp_Mae As String = "Id_SituacaoEmp_Mae"
			Public Shared Id_SituacaoEmp_Pai As String = "Id_SituacaoEmp_Pai"
			Public Shared Id_TipoDocIdent As String = "Id_TipoDocIdent"
			Public Shared Id_Utilizador As String = "Id_Utilizador"
			Public Shared IdTipoDocMae As String = "IdTipoDocMae"
			Public Shared IdTipoDocPai As String = "IdTipoDocPai"
			Public Shared Mae As String = "Mae"
			Public Shared MoradaMae As String = "MoradaMae"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared N_Benef As String = "N_Benef"
			Public Shared NArquivoMorto As String = "NArquivoMorto"
			Public Shared Nascimento As String = "Nascimento"
			Public Shared NElementosAgregado As String = "NElementosAgregado"
			Public Shared NFiscal As String = "NFiscal"
			Public Shared NFiscalMAE As String = "NFiscalMAE"
			Public Shared NFiscalPAI As String = "NFiscalPAI"
			Public Shared Nib As String = "Nib"
			Public Shared Nome As String = "Nome"
			Public Shared NumeroProcesso As String = "NumeroProcesso"
			Public Shared NumSigo As String = "NumSigo"
			Public Shared Observ As String = "Observ"
			Public Shared OutroDocIdent As String = "OutroDocIdent"
			Public Shared Pai As String = "Pai"
			''' <summary>
			''' Listed after Pai, in the same order as the schema.
			''' </summary>
			Public Shared MoradaPai As String = "MoradaPai"
			Public Shared Passaporte As String = "Passaporte"
			Public Shared Residencia As String = "Residencia"
			Public Shared Sexo As String = "Sexo"
			Public Shared SexoMae As String = "SexoMae"
			Public Shared SexoPai As String = "SexoPai"
			Public Shared SubsidioEntidade As String = "SubsidioEntidade"
			Public Shared SubsidioNumero As String = "SubsidioNumero"
			Public Shared Swift_Bic As String = "Swift_Bic"
			Public Shared TELEFONE1 As String = "TELEFONE1"
			Public Shared TELEFONE2 As String = "TELEFONE2"
			Public Shared TELEFONE3 As String = "TELEFONE3"
			Public Shared Telemovel As String = "Telemovel"
			Public Shared Telemovel_Mae As String = "Telemovel_Mae"
			Public Shared Telemovel_Pai As String = "Telemovel_Pai"
			Public Shared Tempo_Percurso As String = "Tempo_Percurso"
			Public Shared ValidadeDocIdent As String = "ValidadeDocIdent"
			Public Shared NumUnicoMISI As String = "NumUnicoMISI"
		End Structure
#End Region
	End Class
End Namespace
