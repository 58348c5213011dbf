Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_AdicaoCurriculoAluno table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AdicaoCurriculoAluno
		Inherits ActiveRecord(Of AdicaoCurriculoAluno)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a fresh row for M_AdicaoCurriculoAluno. The schema is ensured first so that
		''' BaseSchema exists before any default is set. SetDefaults then fills the columns, and
		''' MarkNew flags the record as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. With False every column starts unset; with True, ForceDefaults
		''' supplies the defaults instead. Both paths end in MarkNew, as the parameterless
		''' constructor does.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the parameterless, key and column constructors. Keeping it separate lets the
		''' useDatabaseDefaults constructor leave it out.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_AdicaoCurriculoAluno equals keyID. Defaults are applied before
		''' the load, so the loaded values replace them. The record is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column. Example: passing Columns.Fk_Matricula and 10 looks the row up by
		''' FK_Matricula equal to 10.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Protected and shared so that every constructor and Schema use one entry point.
		''' GetTableSchema's guard makes repeated calls do nothing.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand, so the shared typed column accessors and CreateQuery work
		''' even before any instance has been constructed.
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
		''' Describes the 50 columns of M_AdicaoCurriculoAluno in a fixed order. The typed column
		''' accessors read Schema.Columns by positions 0 to 49, so this order must be kept.
		''' </summary>
		Private Shared Sub GetTableSchema()
			' Skips the build once the schema is initialized, so repeated constructor calls
			' neither rebuild nor re-register it.
			If Not IsSchemaInitialized Then
				' Bound to the SubSonicProviderEnsinoBasico provider and the dbo schema. The same
				' provider name is used for the registration at the end of this method.
				Dim schema As New TableSchema.Table("M_AdicaoCurriculoAluno", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Column 0 is the identity key: auto-increment and not nullable. Its property
				' therefore reads a plain Integer and has no HasValue companion.
				Dim colvarPk_AdicaoCurriculoAluno As New TableSchema.TableColumn(schema)
				colvarPk_AdicaoCurriculoAluno.ColumnName = "PK_AdicaoCurriculoAluno"
				colvarPk_AdicaoCurriculoAluno.DataType = DbType.Int32
				colvarPk_AdicaoCurriculoAluno.MaxLength = 0
				colvarPk_AdicaoCurriculoAluno.AutoIncrement = True
				colvarPk_AdicaoCurriculoAluno.IsNullable = False
				colvarPk_AdicaoCurriculoAluno.IsPrimaryKey = True
				colvarPk_AdicaoCurriculoAluno.IsForeignKey = False
				colvarPk_AdicaoCurriculoAluno.IsReadOnly = False
				schema.Columns.Add(colvarPk_AdicaoCurriculoAluno)

				' Column 1 is a nullable date. Its property maps a NULL to 1900-01-01, and
				' DataSituacaoHasValue tells that placeholder apart from a stored date.
				Dim colvarDataSituacao As New TableSchema.TableColumn(schema)
				colvarDataSituacao.ColumnName = "DataSituacao"
				colvarDataSituacao.DataType = DbType.DateTime
				colvarDataSituacao.MaxLength = 0
				colvarDataSituacao.AutoIncrement = False
				colvarDataSituacao.IsNullable = True
				colvarDataSituacao.IsPrimaryKey = False
				colvarDataSituacao.IsForeignKey = False
				colvarDataSituacao.IsReadOnly = False
				schema.Columns.Add(colvarDataSituacao)

				' Column 2 is the first of three unjustified-absence columns (2 to 4), one per
				' period. They hold nullable text, not integers, so any count must be parsed by
				' the caller.
				Dim colvarFaltasInjustificadas1Periodo As New TableSchema.TableColumn(schema)
				colvarFaltasInjustificadas1Periodo.ColumnName = "FaltasInjustificadas1Periodo"
				colvarFaltasInjustificadas1Periodo.DataType = DbType.String
				colvarFaltasInjustificadas1Periodo.MaxLength = 0
				colvarFaltasInjustificadas1Periodo.AutoIncrement = False
				colvarFaltasInjustificadas1Periodo.IsNullable = True
				colvarFaltasInjustificadas1Periodo.IsPrimaryKey = False
				colvarFaltasInjustificadas1Periodo.IsForeignKey = False
				colvarFaltasInjustificadas1Periodo.IsReadOnly = False
				schema.Columns.Add(colvarFaltasInjustificadas1Periodo)

				' Column 3, second period of the unjustified absences, with the same nullable text
				' shape as column 2.
				Dim colvarFaltasInjustificadas2Periodo As New TableSchema.TableColumn(schema)
				colvarFaltasInjustificadas2Periodo.ColumnName = "FaltasInjustificadas2Periodo"
				colvarFaltasInjustificadas2Periodo.DataType = DbType.String
				colvarFaltasInjustificadas2Periodo.MaxLength = 0
				colvarFaltasInjustificadas2Periodo.AutoIncrement = False
				colvarFaltasInjustificadas2Periodo.IsNullable = True
				colvarFaltasInjustificadas2Periodo.IsPrimaryKey = False
				colvarFaltasInjustificadas2Periodo.IsForeignKey = False
				colvarFaltasInjustificadas2Periodo.IsReadOnly = False
				schema.Columns.Add(colvarFaltasInjustificadas2Periodo)

				' Column 4, third period. The justified-absence series starts right after it, at
				' index 5.
				Dim colvarFaltasInjustificadas3Periodo As New TableSchema.TableColumn(schema)
				colvarFaltasInjustificadas3Periodo.ColumnName = "FaltasInjustificadas3Periodo"
				colvarFaltasInjustificadas3Periodo.DataType = DbType.String
				colvarFaltasInjustificadas3Periodo.MaxLength = 0
				colvarFaltasInjustificadas3Periodo.AutoIncrement = False
				colvarFaltasInjustificadas3Periodo.IsNullable = True
				colvarFaltasInjustificadas3Periodo.IsPrimaryKey = False
				colvarFaltasInjustificadas3Periodo.IsForeignKey = False
				colvarFaltasInjustificadas3Periodo.IsReadOnly = False
				schema.Columns.Add(colvarFaltasInjustificadas3Periodo)

				' Column 5 is the first of the three justified-absence columns (5 to 7). These are
				' also nullable text.
				Dim colvarFaltasJustificadas1Periodo As New TableSchema.TableColumn(schema)
				colvarFaltasJustificadas1Periodo.ColumnName = "FaltasJustificadas1Periodo"
				colvarFaltasJustificadas1Periodo.DataType = DbType.String
				colvarFaltasJustificadas1Periodo.MaxLength = 0
				colvarFaltasJustificadas1Periodo.AutoIncrement = False
				colvarFaltasJustificadas1Periodo.IsNullable = True
				colvarFaltasJustificadas1Periodo.IsPrimaryKey = False
				colvarFaltasJustificadas1Periodo.IsForeignKey = False
				colvarFaltasJustificadas1Periodo.IsReadOnly = False
				schema.Columns.Add(colvarFaltasJustificadas1Periodo)

				' Column 6, justified absences of the second period.
				Dim colvarFaltasJustificadas2Periodo As New TableSchema.TableColumn(schema)
				colvarFaltasJustificadas2Periodo.ColumnName = "FaltasJustificadas2Periodo"
				colvarFaltasJustificadas2Periodo.DataType = DbType.String
				colvarFaltasJustificadas2Periodo.MaxLength = 0
				colvarFaltasJustificadas2Periodo.AutoIncrement = False
				colvarFaltasJustificadas2Periodo.IsNullable = True
				colvarFaltasJustificadas2Periodo.IsPrimaryKey = False
				colvarFaltasJustificadas2Periodo.IsForeignKey = False
				colvarFaltasJustificadas2Periodo.IsReadOnly = False
				schema.Columns.Add(colvarFaltasJustificadas2Periodo)

				' Column 7, justified absences of the third period. The integer alinea columns
				' follow from index 8.
				Dim colvarFaltasJustificadas3Periodo As New TableSchema.TableColumn(schema)
				colvarFaltasJustificadas3Periodo.ColumnName = "FaltasJustificadas3Periodo"
				colvarFaltasJustificadas3Periodo.DataType = DbType.String
				colvarFaltasJustificadas3Periodo.MaxLength = 0
				colvarFaltasJustificadas3Periodo.AutoIncrement = False
				colvarFaltasJustificadas3Periodo.IsNullable = True
				colvarFaltasJustificadas3Periodo.IsPrimaryKey = False
				colvarFaltasJustificadas3Periodo.IsForeignKey = False
				colvarFaltasJustificadas3Periodo.IsReadOnly = False
				schema.Columns.Add(colvarFaltasJustificadas3Periodo)

				' Column 8 is a nullable integer for the first period. Although it is named FK_,
				' it is declared with IsForeignKey False, so the schema records no link to another
				' table.
				Dim colvarFk_Alinea1Periodo As New TableSchema.TableColumn(schema)
				colvarFk_Alinea1Periodo.ColumnName = "FK_Alinea1Periodo"
				colvarFk_Alinea1Periodo.DataType = DbType.Int32
				colvarFk_Alinea1Periodo.MaxLength = 0
				colvarFk_Alinea1Periodo.AutoIncrement = False
				colvarFk_Alinea1Periodo.IsNullable = True
				colvarFk_Alinea1Periodo.IsPrimaryKey = False
				colvarFk_Alinea1Periodo.IsForeignKey = False
				colvarFk_Alinea1Periodo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Alinea1Periodo)

				' Column 9 is the intercalar counterpart of column 8. Each period has a plain and
				' an intercalar alinea column, alternating over indexes 8 to 13.
				Dim colvarFk_Alinea1PeriodoIntercalar As New TableSchema.TableColumn(schema)
				colvarFk_Alinea1PeriodoIntercalar.ColumnName = "FK_Alinea1PeriodoIntercalar"
				colvarFk_Alinea1PeriodoIntercalar.DataType = DbType.Int32
				colvarFk_Alinea1PeriodoIntercalar.MaxLength = 0
				colvarFk_Alinea1PeriodoIntercalar.AutoIncrement = False
				colvarFk_Alinea1PeriodoIntercalar.IsNullable = True
				colvarFk_Alinea1PeriodoIntercalar.IsPrimaryKey = False
				colvarFk_Alinea1PeriodoIntercalar.IsForeignKey = False
				colvarFk_Alinea1PeriodoIntercalar.IsReadOnly = False
				schema.Columns.Add(colvarFk_Alinea1PeriodoIntercalar)

				' Column 10, alinea of the second period.
				Dim colvarFk_Alinea2Periodo As New TableSchema.TableColumn(schema)
				colvarFk_Alinea2Periodo.ColumnName = "FK_Alinea2Periodo"
				colvarFk_Alinea2Periodo.DataType = DbType.Int32
				colvarFk_Alinea2Periodo.MaxLength = 0
				colvarFk_Alinea2Periodo.AutoIncrement = False
				colvarFk_Alinea2Periodo.IsNullable = True
				colvarFk_Alinea2Periodo.IsPrimaryKey = False
				colvarFk_Alinea2Periodo.IsForeignKey = False
				colvarFk_Alinea2Periodo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Alinea2Periodo)

				' Column 11, intercalar alinea of the second period.
				Dim colvarFk_Alinea2PeriodoIntercalar As New TableSchema.TableColumn(schema)
				colvarFk_Alinea2PeriodoIntercalar.ColumnName = "FK_Alinea2PeriodoIntercalar"
				colvarFk_Alinea2PeriodoIntercalar.DataType = DbType.Int32
				colvarFk_Alinea2PeriodoIntercalar.MaxLength = 0
				colvarFk_Alinea2PeriodoIntercalar.AutoIncrement = False
				colvarFk_Alinea2PeriodoIntercalar.IsNullable = True
				colvarFk_Alinea2PeriodoIntercalar.IsPrimaryKey = False
				colvarFk_Alinea2PeriodoIntercalar.IsForeignKey = False
				colvarFk_Alinea2PeriodoIntercalar.IsReadOnly = False
				schema.Columns.Add(colvarFk_Alinea2PeriodoIntercalar)

				' Column 12, alinea of the third period.
				Dim colvarFk_Alinea3Periodo As New TableSchema.TableColumn(schema)
				colvarFk_Alinea3Periodo.ColumnName = "FK_Alinea3Periodo"
				colvarFk_Alinea3Periodo.DataType = DbType.Int32
				colvarFk_Alinea3Periodo.MaxLength = 0
				colvarFk_Alinea3Periodo.AutoIncrement = False
				colvarFk_Alinea3Periodo.IsNullable = True
				colvarFk_Alinea3Periodo.IsPrimaryKey = False
				colvarFk_Alinea3Periodo.IsForeignKey = False
				colvarFk_Alinea3Periodo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Alinea3Periodo)

				' Column 13, intercalar alinea of the third period, the last of the six
				' alternating alinea columns.
				Dim colvarFk_Alinea3PeriodoIntercalar As New TableSchema.TableColumn(schema)
				colvarFk_Alinea3PeriodoIntercalar.ColumnName = "FK_Alinea3PeriodoIntercalar"
				colvarFk_Alinea3PeriodoIntercalar.DataType = DbType.Int32
				colvarFk_Alinea3PeriodoIntercalar.MaxLength = 0
				colvarFk_Alinea3PeriodoIntercalar.AutoIncrement = False
				colvarFk_Alinea3PeriodoIntercalar.IsNullable = True
				colvarFk_Alinea3PeriodoIntercalar.IsPrimaryKey = False
				colvarFk_Alinea3PeriodoIntercalar.IsForeignKey = False
				colvarFk_Alinea3PeriodoIntercalar.IsReadOnly = False
				schema.Columns.Add(colvarFk_Alinea3PeriodoIntercalar)

				' Column 14, FK_Avaliacao. The five FK_ columns at 14 to 18 appear in alphabetical
				' order, and all of them are nullable integers with IsForeignKey False.
				Dim colvarFk_Avaliacao As New TableSchema.TableColumn(schema)
				colvarFk_Avaliacao.ColumnName = "FK_Avaliacao"
				colvarFk_Avaliacao.DataType = DbType.Int32
				colvarFk_Avaliacao.MaxLength = 0
				colvarFk_Avaliacao.AutoIncrement = False
				colvarFk_Avaliacao.IsNullable = True
				colvarFk_Avaliacao.IsPrimaryKey = False
				colvarFk_Avaliacao.IsForeignKey = False
				colvarFk_Avaliacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_Avaliacao)

				' Column 15, the subject key. A NULL here reads back as 0 through Fk_Disciplina.
				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "FK_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				colvarFk_Disciplina.IsForeignKey = False
				colvarFk_Disciplina.IsReadOnly = False
				schema.Columns.Add(colvarFk_Disciplina)

				' Column 16, FK_Matricula. It is nullable like the other keys, so a row can exist
				' with no enrolment set.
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

				' Column 17, FK_SituacaoMatricula.
				Dim colvarFk_SituacaoMatricula As New TableSchema.TableColumn(schema)
				colvarFk_SituacaoMatricula.ColumnName = "FK_SituacaoMatricula"
				colvarFk_SituacaoMatricula.DataType = DbType.Int32
				colvarFk_SituacaoMatricula.MaxLength = 0
				colvarFk_SituacaoMatricula.AutoIncrement = False
				colvarFk_SituacaoMatricula.IsNullable = True
				colvarFk_SituacaoMatricula.IsPrimaryKey = False
				colvarFk_SituacaoMatricula.IsForeignKey = False
				colvarFk_SituacaoMatricula.IsReadOnly = False
				schema.Columns.Add(colvarFk_SituacaoMatricula)

				' Column 18, FK_TipoAvaliacao, the last integer key before the grade columns.
				Dim colvarFk_TipoAvaliacao As New TableSchema.TableColumn(schema)
				colvarFk_TipoAvaliacao.ColumnName = "FK_TipoAvaliacao"
				colvarFk_TipoAvaliacao.DataType = DbType.Int32
				colvarFk_TipoAvaliacao.MaxLength = 0
				colvarFk_TipoAvaliacao.AutoIncrement = False
				colvarFk_TipoAvaliacao.IsNullable = True
				colvarFk_TipoAvaliacao.IsPrimaryKey = False
				colvarFk_TipoAvaliacao.IsForeignKey = False
				colvarFk_TipoAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_TipoAvaliacao)

				' Column 19 starts the first-period grade group (19 to 25). The group holds the
				' grade, Descricao, Fantasia, Intercalar, IntercalarDescricao and two Boolean
				' Positiva flags. The second and third periods repeat this seven-column shape at
				' 26 and 33.
				Dim colvarNota1P As New TableSchema.TableColumn(schema)
				colvarNota1P.ColumnName = "Nota1P"
				colvarNota1P.DataType = DbType.String
				colvarNota1P.MaxLength = 0
				colvarNota1P.AutoIncrement = False
				colvarNota1P.IsNullable = True
				colvarNota1P.IsPrimaryKey = False
				colvarNota1P.IsForeignKey = False
				colvarNota1P.IsReadOnly = False
				schema.Columns.Add(colvarNota1P)

				' Column 20, nullable text next to the first-period grade.
				Dim colvarNota1PDescricao As New TableSchema.TableColumn(schema)
				colvarNota1PDescricao.ColumnName = "Nota1PDescricao"
				colvarNota1PDescricao.DataType = DbType.String
				colvarNota1PDescricao.MaxLength = 0
				colvarNota1PDescricao.AutoIncrement = False
				colvarNota1PDescricao.IsNullable = True
				colvarNota1PDescricao.IsPrimaryKey = False
				colvarNota1PDescricao.IsForeignKey = False
				colvarNota1PDescricao.IsReadOnly = False
				schema.Columns.Add(colvarNota1PDescricao)

				' Column 21, Nota1PFantasia, nullable text.
				Dim colvarNota1PFantasia As New TableSchema.TableColumn(schema)
				colvarNota1PFantasia.ColumnName = "Nota1PFantasia"
				colvarNota1PFantasia.DataType = DbType.String
				colvarNota1PFantasia.MaxLength = 0
				colvarNota1PFantasia.AutoIncrement = False
				colvarNota1PFantasia.IsNullable = True
				colvarNota1PFantasia.IsPrimaryKey = False
				colvarNota1PFantasia.IsForeignKey = False
				colvarNota1PFantasia.IsReadOnly = False
				schema.Columns.Add(colvarNota1PFantasia)

				' Column 22, the intercalar grade of the first period, stored as text like Nota1P.
				Dim colvarNota1PIntercalar As New TableSchema.TableColumn(schema)
				colvarNota1PIntercalar.ColumnName = "Nota1PIntercalar"
				colvarNota1PIntercalar.DataType = DbType.String
				colvarNota1PIntercalar.MaxLength = 0
				colvarNota1PIntercalar.AutoIncrement = False
				colvarNota1PIntercalar.IsNullable = True
				colvarNota1PIntercalar.IsPrimaryKey = False
				colvarNota1PIntercalar.IsForeignKey = False
				colvarNota1PIntercalar.IsReadOnly = False
				schema.Columns.Add(colvarNota1PIntercalar)

				' Column 23, nullable text paired with the intercalar grade.
				Dim colvarNota1PIntercalarDescricao As New TableSchema.TableColumn(schema)
				colvarNota1PIntercalarDescricao.ColumnName = "Nota1PIntercalarDescricao"
				colvarNota1PIntercalarDescricao.DataType = DbType.String
				colvarNota1PIntercalarDescricao.MaxLength = 0
				colvarNota1PIntercalarDescricao.AutoIncrement = False
				colvarNota1PIntercalarDescricao.IsNullable = True
				colvarNota1PIntercalarDescricao.IsPrimaryKey = False
				colvarNota1PIntercalarDescricao.IsForeignKey = False
				colvarNota1PIntercalarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarNota1PIntercalarDescricao)

				' Column 24, a nullable Boolean. A NULL reads as False through
				' Nota1PIntercalarPositiva.
				Dim colvarNota1PIntercalarPositiva As New TableSchema.TableColumn(schema)
				colvarNota1PIntercalarPositiva.ColumnName = "Nota1PIntercalarPositiva"
				colvarNota1PIntercalarPositiva.DataType = DbType.Boolean
				colvarNota1PIntercalarPositiva.MaxLength = 0
				colvarNota1PIntercalarPositiva.AutoIncrement = False
				colvarNota1PIntercalarPositiva.IsNullable = True
				colvarNota1PIntercalarPositiva.IsPrimaryKey = False
				colvarNota1PIntercalarPositiva.IsForeignKey = False
				colvarNota1PIntercalarPositiva.IsReadOnly = False
				schema.Columns.Add(colvarNota1PIntercalarPositiva)

				' Column 25, the nullable Boolean flag for Nota1P, which closes the first-period
				' group.
				Dim colvarNota1PPositiva As New TableSchema.TableColumn(schema)
				colvarNota1PPositiva.ColumnName = "Nota1PPositiva"
				colvarNota1PPositiva.DataType = DbType.Boolean
				colvarNota1PPositiva.MaxLength = 0
				colvarNota1PPositiva.AutoIncrement = False
				colvarNota1PPositiva.IsNullable = True
				colvarNota1PPositiva.IsPrimaryKey = False
				colvarNota1PPositiva.IsForeignKey = False
				colvarNota1PPositiva.IsReadOnly = False
				schema.Columns.Add(colvarNota1PPositiva)

				' Column 26 starts the second period. Offsets within the group match the first
				' period: grade +0, Descricao +1, Fantasia +2, Intercalar +3, IntercalarDescricao
				' +4, IntercalarPositiva +5, Positiva +6.
				Dim colvarNota2P As New TableSchema.TableColumn(schema)
				colvarNota2P.ColumnName = "Nota2P"
				colvarNota2P.DataType = DbType.String
				colvarNota2P.MaxLength = 0
				colvarNota2P.AutoIncrement = False
				colvarNota2P.IsNullable = True
				colvarNota2P.IsPrimaryKey = False
				colvarNota2P.IsForeignKey = False
				colvarNota2P.IsReadOnly = False
				schema.Columns.Add(colvarNota2P)

				' Column 27, offset +1 of the second-period group.
				Dim colvarNota2PDescricao As New TableSchema.TableColumn(schema)
				colvarNota2PDescricao.ColumnName = "Nota2PDescricao"
				colvarNota2PDescricao.DataType = DbType.String
				colvarNota2PDescricao.MaxLength = 0
				colvarNota2PDescricao.AutoIncrement = False
				colvarNota2PDescricao.IsNullable = True
				colvarNota2PDescricao.IsPrimaryKey = False
				colvarNota2PDescricao.IsForeignKey = False
				colvarNota2PDescricao.IsReadOnly = False
				schema.Columns.Add(colvarNota2PDescricao)

				' Column 28, offset +2.
				Dim colvarNota2PFantasia As New TableSchema.TableColumn(schema)
				colvarNota2PFantasia.ColumnName = "Nota2PFantasia"
				colvarNota2PFantasia.DataType = DbType.String
				colvarNota2PFantasia.MaxLength = 0
				colvarNota2PFantasia.AutoIncrement = False
				colvarNota2PFantasia.IsNullable = True
				colvarNota2PFantasia.IsPrimaryKey = False
				colvarNota2PFantasia.IsForeignKey = False
				colvarNota2PFantasia.IsReadOnly = False
				schema.Columns.Add(colvarNota2PFantasia)

				' Column 29, the second-period intercalar grade, stored as text.
				Dim colvarNota2PIntercalar As New TableSchema.TableColumn(schema)
				colvarNota2PIntercalar.ColumnName = "Nota2PIntercalar"
				colvarNota2PIntercalar.DataType = DbType.String
				colvarNota2PIntercalar.MaxLength = 0
				colvarNota2PIntercalar.AutoIncrement = False
				colvarNota2PIntercalar.IsNullable = True
				colvarNota2PIntercalar.IsPrimaryKey = False
				colvarNota2PIntercalar.IsForeignKey = False
				colvarNota2PIntercalar.IsReadOnly = False
				schema.Columns.Add(colvarNota2PIntercalar)

				' Column 30, offset +4.
				Dim colvarNota2PIntercalarDescricao As New TableSchema.TableColumn(schema)
				colvarNota2PIntercalarDescricao.ColumnName = "Nota2PIntercalarDescricao"
				colvarNota2PIntercalarDescricao.DataType = DbType.String
				colvarNota2PIntercalarDescricao.MaxLength = 0
				colvarNota2PIntercalarDescricao.AutoIncrement = False
				colvarNota2PIntercalarDescricao.IsNullable = True
				colvarNota2PIntercalarDescricao.IsPrimaryKey = False
				colvarNota2PIntercalarDescricao.IsForeignKey = False
				colvarNota2PIntercalarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarNota2PIntercalarDescricao)

				' Column 31, a nullable Boolean read as False when NULL.
				Dim colvarNota2PIntercalarPositiva As New TableSchema.TableColumn(schema)
				colvarNota2PIntercalarPositiva.ColumnName = "Nota2PIntercalarPositiva"
				colvarNota2PIntercalarPositiva.DataType = DbType.Boolean
				colvarNota2PIntercalarPositiva.MaxLength = 0
				colvarNota2PIntercalarPositiva.AutoIncrement = False
				colvarNota2PIntercalarPositiva.IsNullable = True
				colvarNota2PIntercalarPositiva.IsPrimaryKey = False
				colvarNota2PIntercalarPositiva.IsForeignKey = False
				colvarNota2PIntercalarPositiva.IsReadOnly = False
				schema.Columns.Add(colvarNota2PIntercalarPositiva)

				' Column 32, the second-period Positiva flag, which closes that group.
				Dim colvarNota2PPositiva As New TableSchema.TableColumn(schema)
				colvarNota2PPositiva.ColumnName = "Nota2PPositiva"
				colvarNota2PPositiva.DataType = DbType.Boolean
				colvarNota2PPositiva.MaxLength = 0
				colvarNota2PPositiva.AutoIncrement = False
				colvarNota2PPositiva.IsNullable = True
				colvarNota2PPositiva.IsPrimaryKey = False
				colvarNota2PPositiva.IsForeignKey = False
				colvarNota2PPositiva.IsReadOnly = False
				schema.Columns.Add(colvarNota2PPositiva)

				' Column 33 starts the third-period group, the last of the three seven-column
				' groups.
				Dim colvarNota3P As New TableSchema.TableColumn(schema)
				colvarNota3P.ColumnName = "Nota3P"
				colvarNota3P.DataType = DbType.String
				colvarNota3P.MaxLength = 0
				colvarNota3P.AutoIncrement = False
				colvarNota3P.IsNullable = True
				colvarNota3P.IsPrimaryKey = False
				colvarNota3P.IsForeignKey = False
				colvarNota3P.IsReadOnly = False
				schema.Columns.Add(colvarNota3P)

				' Column 34, offset +1 of the third-period group.
				Dim colvarNota3PDescricao As New TableSchema.TableColumn(schema)
				colvarNota3PDescricao.ColumnName = "Nota3PDescricao"
				colvarNota3PDescricao.DataType = DbType.String
				colvarNota3PDescricao.MaxLength = 0
				colvarNota3PDescricao.AutoIncrement = False
				colvarNota3PDescricao.IsNullable = True
				colvarNota3PDescricao.IsPrimaryKey = False
				colvarNota3PDescricao.IsForeignKey = False
				colvarNota3PDescricao.IsReadOnly = False
				schema.Columns.Add(colvarNota3PDescricao)

				' Column 35, offset +2.
				Dim colvarNota3PFantasia As New TableSchema.TableColumn(schema)
				colvarNota3PFantasia.ColumnName = "Nota3PFantasia"
				colvarNota3PFantasia.DataType = DbType.String
				colvarNota3PFantasia.MaxLength = 0
				colvarNota3PFantasia.AutoIncrement = False
				colvarNota3PFantasia.IsNullable = True
				colvarNota3PFantasia.IsPrimaryKey = False
				colvarNota3PFantasia.IsForeignKey = False
				colvarNota3PFantasia.IsReadOnly = False
				schema.Columns.Add(colvarNota3PFantasia)

				' Column 36, the third-period intercalar grade, stored as text.
				Dim colvarNota3PIntercalar As New TableSchema.TableColumn(schema)
				colvarNota3PIntercalar.ColumnName = "Nota3PIntercalar"
				colvarNota3PIntercalar.DataType = DbType.String
				colvarNota3PIntercalar.MaxLength = 0
				colvarNota3PIntercalar.AutoIncrement = False
				colvarNota3PIntercalar.IsNullable = True
				colvarNota3PIntercalar.IsPrimaryKey = False
				colvarNota3PIntercalar.IsForeignKey = False
				colvarNota3PIntercalar.IsReadOnly = False
				schema.Columns.Add(colvarNota3PIntercalar)

				' Column 37, offset +4.
				Dim colvarNota3PIntercalarDescricao As New TableSchema.TableColumn(schema)
				colvarNota3PIntercalarDescricao.ColumnName = "Nota3PIntercalarDescricao"
				colvarNota3PIntercalarDescricao.DataType = DbType.String
				colvarNota3PIntercalarDescricao.MaxLength = 0
				colvarNota3PIntercalarDescricao.AutoIncrement = False
				colvarNota3PIntercalarDescricao.IsNullable = True
				colvarNota3PIntercalarDescricao.IsPrimaryKey = False
				colvarNota3PIntercalarDescricao.IsForeignKey = False
				colvarNota3PIntercalarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarNota3PIntercalarDescricao)

				' Column 38, a nullable Boolean.
				Dim colvarNota3PIntercalarPositiva As New TableSchema.TableColumn(schema)
				colvarNota3PIntercalarPositiva.ColumnName = "Nota3PIntercalarPositiva"
				colvarNota3PIntercalarPositiva.DataType = DbType.Boolean
				colvarNota3PIntercalarPositiva.MaxLength = 0
				colvarNota3PIntercalarPositiva.AutoIncrement = False
				colvarNota3PIntercalarPositiva.IsNullable = True
				colvarNota3PIntercalarPositiva.IsPrimaryKey = False
				colvarNota3PIntercalarPositiva.IsForeignKey = False
				colvarNota3PIntercalarPositiva.IsReadOnly = False
				schema.Columns.Add(colvarNota3PIntercalarPositiva)

				' Column 39, the third-period Positiva flag. It is the last grade column, and
				' Ordem follows at 40.
				Dim colvarNota3PPositiva As New TableSchema.TableColumn(schema)
				colvarNota3PPositiva.ColumnName = "Nota3PPositiva"
				colvarNota3PPositiva.DataType = DbType.Boolean
				colvarNota3PPositiva.MaxLength = 0
				colvarNota3PPositiva.AutoIncrement = False
				colvarNota3PPositiva.IsNullable = True
				colvarNota3PPositiva.IsPrimaryKey = False
				colvarNota3PPositiva.IsForeignKey = False
				colvarNota3PPositiva.IsReadOnly = False
				schema.Columns.Add(colvarNota3PPositiva)

				' Column 40, Ordem, a nullable integer. It reads as 0 when NULL, so an unset order
				' and an explicit 0 look the same unless OrdemHasValue is checked.
				Dim colvarOrdem As New TableSchema.TableColumn(schema)
				colvarOrdem.ColumnName = "Ordem"
				colvarOrdem.DataType = DbType.Int32
				colvarOrdem.MaxLength = 0
				colvarOrdem.AutoIncrement = False
				colvarOrdem.IsNullable = True
				colvarOrdem.IsPrimaryKey = False
				colvarOrdem.IsForeignKey = False
				colvarOrdem.IsReadOnly = False
				schema.Columns.Add(colvarOrdem)

				' Column 41 starts the lesson counts, three per period in the order Assistidas,
				' Dadas, Previstas: 41 to 43 for the first period, 44 to 46 for the second, 47 to
				' 49 for the third. Unlike the absence columns, these are integers.
				Dim colvarAulasAssistidas1P As New TableSchema.TableColumn(schema)
				colvarAulasAssistidas1P.ColumnName = "AulasAssistidas1P"
				colvarAulasAssistidas1P.DataType = DbType.Int32
				colvarAulasAssistidas1P.MaxLength = 0
				colvarAulasAssistidas1P.AutoIncrement = False
				colvarAulasAssistidas1P.IsNullable = True
				colvarAulasAssistidas1P.IsPrimaryKey = False
				colvarAulasAssistidas1P.IsForeignKey = False
				colvarAulasAssistidas1P.IsReadOnly = False
				schema.Columns.Add(colvarAulasAssistidas1P)

				' Column 42, AulasDadas1P.
				Dim colvarAulasDadas1P As New TableSchema.TableColumn(schema)
				colvarAulasDadas1P.ColumnName = "AulasDadas1P"
				colvarAulasDadas1P.DataType = DbType.Int32
				colvarAulasDadas1P.MaxLength = 0
				colvarAulasDadas1P.AutoIncrement = False
				colvarAulasDadas1P.IsNullable = True
				colvarAulasDadas1P.IsPrimaryKey = False
				colvarAulasDadas1P.IsForeignKey = False
				colvarAulasDadas1P.IsReadOnly = False
				schema.Columns.Add(colvarAulasDadas1P)

				' Column 43, AulasPrevistas1P, which closes the first-period counts.
				Dim colvarAulasPrevistas1P As New TableSchema.TableColumn(schema)
				colvarAulasPrevistas1P.ColumnName = "AulasPrevistas1P"
				colvarAulasPrevistas1P.DataType = DbType.Int32
				colvarAulasPrevistas1P.MaxLength = 0
				colvarAulasPrevistas1P.AutoIncrement = False
				colvarAulasPrevistas1P.IsNullable = True
				colvarAulasPrevistas1P.IsPrimaryKey = False
				colvarAulasPrevistas1P.IsForeignKey = False
				colvarAulasPrevistas1P.IsReadOnly = False
				schema.Columns.Add(colvarAulasPrevistas1P)

				' Column 44, start of the second-period counts.
				Dim colvarAulasAssistidas2P As New TableSchema.TableColumn(schema)
				colvarAulasAssistidas2P.ColumnName = "AulasAssistidas2P"
				colvarAulasAssistidas2P.DataType = DbType.Int32
				colvarAulasAssistidas2P.MaxLength = 0
				colvarAulasAssistidas2P.AutoIncrement = False
				colvarAulasAssistidas2P.IsNullable = True
				colvarAulasAssistidas2P.IsPrimaryKey = False
				colvarAulasAssistidas2P.IsForeignKey = False
				colvarAulasAssistidas2P.IsReadOnly = False
				schema.Columns.Add(colvarAulasAssistidas2P)

				' Column 45, AulasDadas2P.
				Dim colvarAulasDadas2P As New TableSchema.TableColumn(schema)
				colvarAulasDadas2P.ColumnName = "AulasDadas2P"
				colvarAulasDadas2P.DataType = DbType.Int32
				colvarAulasDadas2P.MaxLength = 0
				colvarAulasDadas2P.AutoIncrement = False
				colvarAulasDadas2P.IsNullable = True
				colvarAulasDadas2P.IsPrimaryKey = False
				colvarAulasDadas2P.IsForeignKey = False
				colvarAulasDadas2P.IsReadOnly = False
				schema.Columns.Add(colvarAulasDadas2P)

				' Column 46, AulasPrevistas2P.
				Dim colvarAulasPrevistas2P As New TableSchema.TableColumn(schema)
				colvarAulasPrevistas2P.ColumnName = "AulasPrevistas2P"
				colvarAulasPrevistas2P.DataType = DbType.Int32
				colvarAulasPrevistas2P.MaxLength = 0
				colvarAulasPrevistas2P.AutoIncrement = False
				colvarAulasPrevistas2P.IsNullable = True
				colvarAulasPrevistas2P.IsPrimaryKey = False
				colvarAulasPrevistas2P.IsForeignKey = False
				colvarAulasPrevistas2P.IsReadOnly = False
				schema.Columns.Add(colvarAulasPrevistas2P)

				' Column 47, start of the third-period counts.
				Dim colvarAulasAssistidas3P As New TableSchema.TableColumn(schema)
				colvarAulasAssistidas3P.ColumnName = "AulasAssistidas3P"
				colvarAulasAssistidas3P.DataType = DbType.Int32
				colvarAulasAssistidas3P.MaxLength = 0
				colvarAulasAssistidas3P.AutoIncrement = False
				colvarAulasAssistidas3P.IsNullable = True
				colvarAulasAssistidas3P.IsPrimaryKey = False
				colvarAulasAssistidas3P.IsForeignKey = False
				colvarAulasAssistidas3P.IsReadOnly = False
				schema.Columns.Add(colvarAulasAssistidas3P)

				' Column 48, AulasDadas3P.
				Dim colvarAulasDadas3P As New TableSchema.TableColumn(schema)
				colvarAulasDadas3P.ColumnName = "AulasDadas3P"
				colvarAulasDadas3P.DataType = DbType.Int32
				colvarAulasDadas3P.MaxLength = 0
				colvarAulasDadas3P.AutoIncrement = False
				colvarAulasDadas3P.IsNullable = True
				colvarAulasDadas3P.IsPrimaryKey = False
				colvarAulasDadas3P.IsForeignKey = False
				colvarAulasDadas3P.IsReadOnly = False
				schema.Columns.Add(colvarAulasDadas3P)

				' Column 49, the last column. Its index is the highest that the typed column
				' accessors use.
				Dim colvarAulasPrevistas3P As New TableSchema.TableColumn(schema)
				colvarAulasPrevistas3P.ColumnName = "AulasPrevistas3P"
				colvarAulasPrevistas3P.DataType = DbType.Int32
				colvarAulasPrevistas3P.MaxLength = 0
				colvarAulasPrevistas3P.AutoIncrement = False
				colvarAulasPrevistas3P.IsNullable = True
				colvarAulasPrevistas3P.IsPrimaryKey = False
				colvarAulasPrevistas3P.IsForeignKey = False
				colvarAulasPrevistas3P.IsReadOnly = False
				schema.Columns.Add(colvarAulasPrevistas3P)

				' Schema checks BaseSchema, so setting it here ends the lazy build.
				BaseSchema = schema
				' Registers the description under the same table name and provider that it was
				' constructed with.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_AdicaoCurriculoAluno", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over this table on each call. Schema builds the description first
		''' when needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The primary key. There is no HasValue companion because the column is not nullable.
		''' </summary>
		<XmlAttribute("Pk_AdicaoCurriculoAluno")> _
		Public Property Pk_AdicaoCurriculoAluno() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_AdicaoCurriculoAluno)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AdicaoCurriculoAluno, value)
			End Set
		End Property

		''' <summary>
		''' Reads the column as Nullable(Of DateTime) and replaces NULL with 1 January 1900, so
		''' callers always get a date. Example: a row with no DataSituacao returns 1900-01-01, and
		''' XML serialization writes that date rather than leaving the attribute out.
		''' </summary>
		<XmlAttribute("DataSituacao")> _
		Public Property DataSituacao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSituacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Writing 1900-01-01 stores that date, not NULL. Clearing the column requires
				' DataSituacaoHasValue = False.
				SetColumnValue(Columns.DataSituacao, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this helper out of serialized output. It is the only way to tell a NULL
		''' date from a stored 1900-01-01.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataSituacaoHasValue() As Boolean
			Get
				' True whenever the column holds any date, including the 1900-01-01 placeholder.
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSituacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes NULL. Setting True on a NULL writes the 1900-01-01
				' placeholder. Setting True on an existing date leaves that date unchanged.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSituacao)
				If Not value Then
					SetColumnValue(Columns.DataSituacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataSituacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Text, with no null mapping. Unlike the numeric properties, the value passes through
		''' exactly as the column store returns it.
		''' </summary>
		<XmlAttribute("FaltasInjustificadas1Periodo")> _
		Public Property FaltasInjustificadas1Periodo() As String
			Get
				Return GetColumnValue(Of String)(Columns.FaltasInjustificadas1Periodo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FaltasInjustificadas1Periodo, value)
			End Set
		End Property

		''' <summary>
		''' Second-period unjustified absences, kept as text like the first period.
		''' </summary>
		<XmlAttribute("FaltasInjustificadas2Periodo")> _
		Public Property FaltasInjustificadas2Periodo() As String
			Get
				Return GetColumnValue(Of String)(Columns.FaltasInjustificadas2Periodo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FaltasInjustificadas2Periodo, value)
			End Set
		End Property

		''' <summary>
		''' Third-period unjustified absences. Whatever text is set is written as it is, with no
		''' numeric check here.
		''' </summary>
		<XmlAttribute("FaltasInjustificadas3Periodo")> _
		Public Property FaltasInjustificadas3Periodo() As String
			Get
				Return GetColumnValue(Of String)(Columns.FaltasInjustificadas3Periodo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FaltasInjustificadas3Periodo, value)
			End Set
		End Property

		''' <summary>
		''' Justified absences of the first period, as text.
		''' </summary>
		<XmlAttribute("FaltasJustificadas1Periodo")> _
		Public Property FaltasJustificadas1Periodo() As String
			Get
				Return GetColumnValue(Of String)(Columns.FaltasJustificadas1Periodo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FaltasJustificadas1Periodo, value)
			End Set
		End Property

		''' <summary>
		''' Justified absences of the second period.
		''' </summary>
		<XmlAttribute("FaltasJustificadas2Periodo")> _
		Public Property FaltasJustificadas2Periodo() As String
			Get
				Return GetColumnValue(Of String)(Columns.FaltasJustificadas2Periodo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FaltasJustificadas2Periodo, value)
			End Set
		End Property

		''' <summary>
		''' Justified absences of the third period, the last of the six absence texts.
		''' </summary>
		<XmlAttribute("FaltasJustificadas3Periodo")> _
		Public Property FaltasJustificadas3Periodo() As String
			Get
				Return GetColumnValue(Of String)(Columns.FaltasJustificadas3Periodo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FaltasJustificadas3Periodo, value)
			End Set
		End Property

		''' <summary>
		''' A NULL reads as 0, so 0 can also mean no value; Fk_Alinea1PeriodoHasValue tells them
		''' apart. Example: after HasValue is set True on a NULL row, this still returns 0, but
		''' HasValue now reports True.
		''' </summary>
		<XmlAttribute("Fk_Alinea1Periodo")> _
		Public Property Fk_Alinea1Periodo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea1Periodo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Any Integer, 0 included, is stored as a value. NULL cannot be written through
				' this setter.
				SetColumnValue(Columns.Fk_Alinea1Periodo, value)
			End Set
		End Property

		''' <summary>
		''' Kept out of XML. This Boolean is how a caller reads or writes NULL, which the Integer
		''' property cannot express.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_Alinea1PeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea1Periodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Three cases: False writes NULL; True on a NULL writes 0; True on an existing
				' value leaves it, so 7 stays 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea1Periodo)
				If Not value Then
					SetColumnValue(Columns.Fk_Alinea1Periodo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Alinea1Periodo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The intercalar alinea of the first period, with the same NULL-to-0 reading as
		''' Fk_Alinea1Periodo.
		''' </summary>
		<XmlAttribute("Fk_Alinea1PeriodoIntercalar")> _
		Public Property Fk_Alinea1PeriodoIntercalar() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea1PeriodoIntercalar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Alinea1PeriodoIntercalar, value)
			End Set
		End Property

		''' <summary>
		''' NULL test for column 9. Its setter follows the same three cases as the other HasValue
		''' properties.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_Alinea1PeriodoIntercalarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea1PeriodoIntercalar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea1PeriodoIntercalar)
				If Not value Then
					SetColumnValue(Columns.Fk_Alinea1PeriodoIntercalar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Alinea1PeriodoIntercalar, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Second-period alinea. A stored 0 and a NULL both read as 0.
		''' </summary>
		<XmlAttribute("Fk_Alinea2Periodo")> _
		Public Property Fk_Alinea2Periodo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea2Periodo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Alinea2Periodo, value)
			End Set
		End Property

		''' <summary>
		''' Check this before trusting a 0 from Fk_Alinea2Periodo.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_Alinea2PeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea2Periodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea2Periodo)
				If Not value Then
					SetColumnValue(Columns.Fk_Alinea2Periodo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Alinea2Periodo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Second-period intercalar alinea, read with the same NULL-to-0 mapping.
		''' </summary>
		<XmlAttribute("Fk_Alinea2PeriodoIntercalar")> _
		Public Property Fk_Alinea2PeriodoIntercalar() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea2PeriodoIntercalar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Alinea2PeriodoIntercalar, value)
			End Set
		End Property

		''' <summary>
		''' Setting True only fills a NULL with 0 and never overwrites a stored alinea.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_Alinea2PeriodoIntercalarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea2PeriodoIntercalar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea2PeriodoIntercalar)
				If Not value Then
					SetColumnValue(Columns.Fk_Alinea2PeriodoIntercalar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Alinea2PeriodoIntercalar, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Third-period alinea, with NULL read as 0.
		''' </summary>
		<XmlAttribute("Fk_Alinea3Periodo")> _
		Public Property Fk_Alinea3Periodo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea3Periodo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Alinea3Periodo, value)
			End Set
		End Property

		''' <summary>
		''' The HasValue pair for column 12. Setting False clears the value to NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_Alinea3PeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea3Periodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea3Periodo)
				If Not value Then
					SetColumnValue(Columns.Fk_Alinea3Periodo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Alinea3Periodo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Third-period intercalar alinea, the last of the six alinea properties.
		''' </summary>
		<XmlAttribute("Fk_Alinea3PeriodoIntercalar")> _
		Public Property Fk_Alinea3PeriodoIntercalar() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea3PeriodoIntercalar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Alinea3PeriodoIntercalar, value)
			End Set
		End Property

		''' <summary>
		''' NULL test and clear switch for column 13.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_Alinea3PeriodoIntercalarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea3PeriodoIntercalar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea3PeriodoIntercalar)
				If Not value Then
					SetColumnValue(Columns.Fk_Alinea3PeriodoIntercalar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Alinea3PeriodoIntercalar, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' FK_Avaliacao, read as 0 when NULL.
		''' </summary>
		<XmlAttribute("Fk_Avaliacao")> _
		Public Property Fk_Avaliacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Avaliacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Avaliacao, value)
			End Set
		End Property

		''' <summary>
		''' Tells whether FK_Avaliacao holds a value. Setting True on a NULL stores 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AvaliacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Avaliacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Avaliacao)
				If Not value Then
					SetColumnValue(Columns.Fk_Avaliacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Avaliacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The subject key. Example: a row saved without a subject reads 0 here, and
		''' Fk_DisciplinaHasValue is False.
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
		''' Setting False writes NULL to FK_Disciplina. Setting True on an existing key keeps it.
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
		''' The enrolment key, with the same NULL-to-0 mapping as the other keys.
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
		''' Needed to tell a row without an enrolment from one whose key really is 0.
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
		''' FK_SituacaoMatricula, read as 0 when NULL.
		''' </summary>
		<XmlAttribute("Fk_SituacaoMatricula")> _
		Public Property Fk_SituacaoMatricula() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SituacaoMatricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_SituacaoMatricula, value)
			End Set
		End Property

		''' <summary>
		''' NULL test and clear switch for column 17.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_SituacaoMatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SituacaoMatricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SituacaoMatricula)
				If Not value Then
					SetColumnValue(Columns.Fk_SituacaoMatricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_SituacaoMatricula, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' FK_TipoAvaliacao, the last of the key properties, with NULL read as 0.
		''' </summary>
		<XmlAttribute("Fk_TipoAvaliacao")> _
		Public Property Fk_TipoAvaliacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoAvaliacao, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL stores 0. Setting False clears the column.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TipoAvaliacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacao)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoAvaliacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoAvaliacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The first-period grade, kept as text with no conversion here.
		''' </summary>
		<XmlAttribute("Nota1P")> _
		Public Property Nota1P() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota1P)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota1P, value)
			End Set
		End Property

		''' <summary>
		''' Text stored next to the first-period grade.
		''' </summary>
		<XmlAttribute("Nota1PDescricao")> _
		Public Property Nota1PDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota1PDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota1PDescricao, value)
			End Set
		End Property

		''' <summary>
		''' Nota1PFantasia, passed through as text.
		''' </summary>
		<XmlAttribute("Nota1PFantasia")> _
		Public Property Nota1PFantasia() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota1PFantasia)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota1PFantasia, value)
			End Set
		End Property

		''' <summary>
		''' The first-period intercalar grade, as text.
		''' </summary>
		<XmlAttribute("Nota1PIntercalar")> _
		Public Property Nota1PIntercalar() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota1PIntercalar)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota1PIntercalar, value)
			End Set
		End Property

		''' <summary>
		''' Text paired with the intercalar grade.
		''' </summary>
		<XmlAttribute("Nota1PIntercalarDescricao")> _
		Public Property Nota1PIntercalarDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota1PIntercalarDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota1PIntercalarDescricao, value)
			End Set
		End Property

		''' <summary>
		''' A NULL reads as False, so "not positive" and "no value" look alike unless
		''' Nota1PIntercalarPositivaHasValue is checked.
		''' </summary>
		<XmlAttribute("Nota1PIntercalarPositiva")> _
		Public Property Nota1PIntercalarPositiva() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota1PIntercalarPositiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				' Writing False stores False, not NULL.
				SetColumnValue(Columns.Nota1PIntercalarPositiva, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL stores False, so the getter's result does not change and only
		''' HasValue flips to True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Nota1PIntercalarPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota1PIntercalarPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota1PIntercalarPositiva)
				If Not value Then
					SetColumnValue(Columns.Nota1PIntercalarPositiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nota1PIntercalarPositiva, False)
				End If
			End Set
		End Property

		''' <summary>
		''' The positiva flag for Nota1P, with NULL read as False.
		''' </summary>
		<XmlAttribute("Nota1PPositiva")> _
		Public Property Nota1PPositiva() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota1PPositiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Nota1PPositiva, value)
			End Set
		End Property

		''' <summary>
		''' Example: on a NULL column, the getter gives False and this gives False. After setting
		''' this True, the getter still gives False but this gives True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Nota1PPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota1PPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota1PPositiva)
				If Not value Then
					SetColumnValue(Columns.Nota1PPositiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nota1PPositiva, False)
				End If
			End Set
		End Property

		''' <summary>
		''' The second-period grade, as text.
		''' </summary>
		<XmlAttribute("Nota2P")> _
		Public Property Nota2P() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota2P)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota2P, value)
			End Set
		End Property

		''' <summary>
		''' Text paired with Nota2P.
		''' </summary>
		<XmlAttribute("Nota2PDescricao")> _
		Public Property Nota2PDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota2PDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota2PDescricao, value)
			End Set
		End Property

		''' <summary>
		''' Nota2PFantasia, passed through as text.
		''' </summary>
		<XmlAttribute("Nota2PFantasia")> _
		Public Property Nota2PFantasia() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota2PFantasia)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota2PFantasia, value)
			End Set
		End Property

		''' <summary>
		''' The second-period intercalar grade, as text.
		''' </summary>
		<XmlAttribute("Nota2PIntercalar")> _
		Public Property Nota2PIntercalar() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota2PIntercalar)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota2PIntercalar, value)
			End Set
		End Property

		''' <summary>
		''' Text paired with the second-period intercalar grade.
		''' </summary>
		<XmlAttribute("Nota2PIntercalarDescricao")> _
		Public Property Nota2PIntercalarDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota2PIntercalarDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota2PIntercalarDescricao, value)
			End Set
		End Property

		''' <summary>
		''' A nullable flag read as False when NULL.
		''' </summary>
		<XmlAttribute("Nota2PIntercalarPositiva")> _
		Public Property Nota2PIntercalarPositiva() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota2PIntercalarPositiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Nota2PIntercalarPositiva, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears the flag to NULL. Setting True keeps an existing True or False.
		''' </summary>
		<XmlIgnore()> _
		Public Property Nota2PIntercalarPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota2PIntercalarPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota2PIntercalarPositiva)
				If Not value Then
					SetColumnValue(Columns.Nota2PIntercalarPositiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nota2PIntercalarPositiva, False)
				End If
			End Set
		End Property

		''' <summary>
		''' The positiva flag for Nota2P.
		''' </summary>
		<XmlAttribute("Nota2PPositiva")> _
		Public Property Nota2PPositiva() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota2PPositiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Nota2PPositiva, value)
			End Set
		End Property

		''' <summary>
		''' NULL test and clear switch for column 32.
		''' </summary>
		<XmlIgnore()> _
		Public Property Nota2PPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota2PPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota2PPositiva)
				If Not value Then
					SetColumnValue(Columns.Nota2PPositiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nota2PPositiva, False)
				End If
			End Set
		End Property

		''' <summary>
		''' The third-period grade, as text.
		''' </summary>
		<XmlAttribute("Nota3P")> _
		Public Property Nota3P() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota3P)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota3P, value)
			End Set
		End Property

		''' <summary>
		''' Text paired with Nota3P.
		''' </summary>
		<XmlAttribute("Nota3PDescricao")> _
		Public Property Nota3PDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota3PDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota3PDescricao, value)
			End Set
		End Property

		''' <summary>
		''' Nota3PFantasia, passed through as text.
		''' </summary>
		<XmlAttribute("Nota3PFantasia")> _
		Public Property Nota3PFantasia() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota3PFantasia)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota3PFantasia, value)
			End Set
		End Property

		''' <summary>
		''' The third-period intercalar grade, as text.
		''' </summary>
		<XmlAttribute("Nota3PIntercalar")> _
		Public Property Nota3PIntercalar() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota3PIntercalar)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota3PIntercalar, value)
			End Set
		End Property

		''' <summary>
		''' Text paired with the third-period intercalar grade.
		''' </summary>
		<XmlAttribute("Nota3PIntercalarDescricao")> _
		Public Property Nota3PIntercalarDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota3PIntercalarDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota3PIntercalarDescricao, value)
			End Set
		End Property

		''' <summary>
		''' Read as False when NULL, like the other Positiva flags.
		''' </summary>
		<XmlAttribute("Nota3PIntercalarPositiva")> _
		Public Property Nota3PIntercalarPositiva() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota3PIntercalarPositiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Nota3PIntercalarPositiva, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL stores False.
		''' </summary>
		<XmlIgnore()> _
		Public Property Nota3PIntercalarPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota3PIntercalarPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota3PIntercalarPositiva)
				If Not value Then
					SetColumnValue(Columns.Nota3PIntercalarPositiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nota3PIntercalarPositiva, False)
				End If
			End Set
		End Property

		''' <summary>
		''' The positiva flag for Nota3P, the last Boolean column.
		''' </summary>
		<XmlAttribute("Nota3PPositiva")> _
		Public Property Nota3PPositiva() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota3PPositiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Nota3PPositiva, value)
			End Set
		End Property

		''' <summary>
		''' NULL test and clear switch for column 39.
		''' </summary>
		<XmlIgnore()> _
		Public Property Nota3PPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota3PPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota3PPositiva)
				If Not value Then
					SetColumnValue(Columns.Nota3PPositiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nota3PPositiva, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Ordem reads 0 when NULL.
		''' </summary>
		<XmlAttribute("Ordem")> _
		Public Property Ordem() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ordem, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL stores 0. Setting False writes NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property OrdemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
				If Not value Then
					SetColumnValue(Columns.Ordem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ordem, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' First-period lesson count, read as 0 when NULL.
		''' </summary>
		<XmlAttribute("AulasAssistidas1P")> _
		Public Property AulasAssistidas1P() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasAssistidas1P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AulasAssistidas1P, value)
			End Set
		End Property

		''' <summary>
		''' Distinguishes an unrecorded count from a recorded zero.
		''' </summary>
		<XmlIgnore()> _
		Public Property AulasAssistidas1PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AulasAssistidas1P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasAssistidas1P)
				If Not value Then
					SetColumnValue(Columns.AulasAssistidas1P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AulasAssistidas1P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Count of lessons given in the first period, with NULL read as 0.
		''' </summary>
		<XmlAttribute("AulasDadas1P")> _
		Public Property AulasDadas1P() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasDadas1P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AulasDadas1P, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL stores 0, which the getter already returned.
		''' </summary>
		<XmlIgnore()> _
		Public Property AulasDadas1PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AulasDadas1P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasDadas1P)
				If Not value Then
					SetColumnValue(Columns.AulasDadas1P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AulasDadas1P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' First-period expected lessons, read as 0 when NULL.
		''' </summary>
		<XmlAttribute("AulasPrevistas1P")> _
		Public Property AulasPrevistas1P() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasPrevistas1P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AulasPrevistas1P, value)
			End Set
		End Property

		''' <summary>
		''' NULL test and clear switch for column 43.
		''' </summary>
		<XmlIgnore()> _
		Public Property AulasPrevistas1PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AulasPrevistas1P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasPrevistas1P)
				If Not value Then
					SetColumnValue(Columns.AulasPrevistas1P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AulasPrevistas1P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Second-period attended lessons, read as 0 when NULL.
		''' </summary>
		<XmlAttribute("AulasAssistidas2P")> _
		Public Property AulasAssistidas2P() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasAssistidas2P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AulasAssistidas2P, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears the count to NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property AulasAssistidas2PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AulasAssistidas2P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasAssistidas2P)
				If Not value Then
					SetColumnValue(Columns.AulasAssistidas2P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AulasAssistidas2P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Second-period lessons given.
		''' </summary>
		<XmlAttribute("AulasDadas2P")> _
		Public Property AulasDadas2P() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasDadas2P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AulasDadas2P, value)
			End Set
		End Property

		''' <summary>
		''' Keeps a stored count when set True, and fills 0 only on a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property AulasDadas2PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AulasDadas2P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasDadas2P)
				If Not value Then
					SetColumnValue(Columns.AulasDadas2P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AulasDadas2P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Second-period expected lessons.
		''' </summary>
		<XmlAttribute("AulasPrevistas2P")> _
		Public Property AulasPrevistas2P() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasPrevistas2P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AulasPrevistas2P, value)
			End Set
		End Property

		''' <summary>
		''' NULL test and clear switch for column 46.
		''' </summary>
		<XmlIgnore()> _
		Public Property AulasPrevistas2PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AulasPrevistas2P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasPrevistas2P)
				If Not value Then
					SetColumnValue(Columns.AulasPrevistas2P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AulasPrevistas2P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Third-period attended lessons, read as 0 when NULL.
		''' </summary>
		<XmlAttribute("AulasAssistidas3P")> _
		Public Property AulasAssistidas3P() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasAssistidas3P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AulasAssistidas3P, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL stores 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property AulasAssistidas3PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AulasAssistidas3P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasAssistidas3P)
				If Not value Then
					SetColumnValue(Columns.AulasAssistidas3P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AulasAssistidas3P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Third-period lessons given.
		''' </summary>
		<XmlAttribute("AulasDadas3P")> _
		Public Property AulasDadas3P() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasDadas3P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AulasDadas3P, value)
			End Set
		End Property

		''' <summary>
		''' NULL test and clear switch for column 48.
		''' </summary>
		<XmlIgnore()> _
		Public Property AulasDadas3PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AulasDadas3P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasDadas3P)
				If Not value Then
					SetColumnValue(Columns.AulasDadas3P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AulasDadas3P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Third-period expected lessons, the last column property.
		''' </summary>
		<XmlAttribute("AulasPrevistas3P")> _
		Public Property AulasPrevistas3P() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasPrevistas3P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AulasPrevistas3P, value)
			End Set
		End Property

		''' <summary>
		''' The final HasValue pair. It follows the same three cases as every other HasValue
		''' property.
		''' </summary>
		<XmlIgnore()> _
		Public Property AulasPrevistas3PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AulasPrevistas3P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AulasPrevistas3P)
				If Not value Then
					SetColumnValue(Columns.AulasPrevistas3P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AulasPrevistas3P, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 matches the first Add in GetTableSchema. These accessors select columns by
		''' position, not by name, so any reordering of the Add calls shifts every one of them.
		''' </summary>
		Public Shared ReadOnly Property Pk_AdicaoCurriculoAlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Position 1, DataSituacao.
		''' </summary>
		Public Shared ReadOnly Property DataSituacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Positions 2 to 4 are the unjustified-absence texts.
		''' </summary>
		Public Shared ReadOnly Property FaltasInjustificadas1PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property FaltasInjustificadas2PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property FaltasInjustificadas3PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Positions 5 to 7 are the justified-absence texts.
		''' </summary>
		Public Shared ReadOnly Property FaltasJustificadas1PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property FaltasJustificadas2PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property FaltasJustificadas3PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Positions 8 to 13 alternate between the plain and the intercalar alinea of each period.
		''' </summary>
		Public Shared ReadOnly Property Fk_Alinea1PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Alinea1PeriodoIntercalarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Alinea2PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Alinea2PeriodoIntercalarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Alinea3PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Alinea3PeriodoIntercalarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		''' <summary>
		''' Positions 14 to 18 are the five FK_ columns in alphabetical order.
		''' </summary>
		Public Shared ReadOnly Property Fk_AvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SituacaoMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoAvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		''' <summary>
		''' Position 19 starts the first-period grade group. Each group spans seven positions, so
		''' the second starts at 26 and the third at 33.
		''' </summary>
		Public Shared ReadOnly Property Nota1PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property Nota1PDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property Nota1PFantasiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property Nota1PIntercalarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		Public Shared ReadOnly Property Nota1PIntercalarDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		Public Shared ReadOnly Property Nota1PIntercalarPositivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		Public Shared ReadOnly Property Nota1PPositivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		''' <summary>
		''' Position 26, the start of the second-period grade group.
		''' </summary>
		Public Shared ReadOnly Property Nota2PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		Public Shared ReadOnly Property Nota2PDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property

		Public Shared ReadOnly Property Nota2PFantasiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		Public Shared ReadOnly Property Nota2PIntercalarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property

		Public Shared ReadOnly Property Nota2PIntercalarDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(30)
			End Get
		End Property

		Public Shared ReadOnly Property Nota2PIntercalarPositivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(31)
			End Get
		End Property

		Public Shared ReadOnly Property Nota2PPositivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(32)
			End Get
		End Property

		''' <summary>
		''' Position 33, the start of the third-period grade group.
		''' </summary>
		Public Shared ReadOnly Property Nota3PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(33)
			End Get
		End Property

		Public Shared ReadOnly Property Nota3PDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(34)
			End Get
		End Property

		Public Shared ReadOnly Property Nota3PFantasiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(35)
			End Get
		End Property

		Public Shared ReadOnly Property Nota3PIntercalarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(36)
			End Get
		End Property

		Public Shared ReadOnly Property Nota3PIntercalarDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(37)
			End Get
		End Property

		Public Shared ReadOnly Property Nota3PIntercalarPositivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(38)
			End Get
		End Property

		Public Shared ReadOnly Property Nota3PPositivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(39)
			End Get
		End Property

		''' <summary>
		''' Position 40, Ordem, between the grade groups and the lesson counts.
		''' </summary>
		Public Shared ReadOnly Property OrdemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(40)
			End Get
		End Property

		''' <summary>
		''' Position 41 starts the lesson counts, three per period.
		''' </summary>
		Public Shared ReadOnly Property AulasAssistidas1PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(41)
			End Get
		End Property

		Public Shared ReadOnly Property AulasDadas1PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(42)
			End Get
		End Property

		Public Shared ReadOnly Property AulasPrevistas1PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(43)
			End Get
		End Property

		Public Shared ReadOnly Property AulasAssistidas2PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(44)
			End Get
		End Property

		Public Shared ReadOnly Property AulasDadas2PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(45)
			End Get
		End Property

		Public Shared ReadOnly Property AulasPrevistas2PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(46)
			End Get
		End Property

		Public Shared ReadOnly Property AulasAssistidas3PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(47)
			End Get
		End Property

		Public Shared ReadOnly Property AulasDadas3PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(48)
			End Get
		End Property

		''' <summary>
		''' Position 49, the last index. A new column added at the end of GetTableSchema would take
		''' position 50.
		''' </summary>
		Public Shared ReadOnly Property AulasPrevistas3PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(49)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that every property passes to GetColumnValue and
		''' SetColumnValue. Each string must match a ColumnName set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a structure to have at least one instance member, and this
			''' field meets that requirement. Nothing else uses it.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' The string uses upper-case "PK_", as the table does, while the field name is Pk_.
			''' </summary>
			Public Shared Pk_AdicaoCurriculoAluno As String = "PK_AdicaoCurriculoAluno"
			Public Shared DataSituacao As String = "DataSituacao"
			Public Shared FaltasInjustificadas1Periodo As String = "FaltasInjustificadas1Periodo"
			Public Shared FaltasInjustificadas2Periodo As String = "FaltasInjustificadas2Periodo"
			Public Shared FaltasInjustificadas3Periodo As String = "FaltasInjustificadas3Periodo"
			Public Shared FaltasJustificadas1Periodo As String = "FaltasJustificadas1Periodo"
			Public Shared FaltasJustificadas2Periodo As String = "FaltasJustificadas2Periodo"
			Public Shared FaltasJustificadas3Periodo As String = "FaltasJustificadas3Periodo"
			''' <summary>
			''' The strings keep the "FK_" of the table even though the field names use Fk_.
			''' </summary>
			Public Shared Fk_Alinea1Periodo As String = "FK_Alinea1Periodo"
			Public Shared Fk_Alinea1PeriodoIntercalar As String = "FK_Alinea1PeriodoIntercalar"
			Public Shared Fk_Alinea2Periodo As String = "FK_Alinea2Periodo"
			Public Shared Fk_Alinea2PeriodoIntercalar As String = "FK_Alinea2PeriodoIntercalar"
			Public Shared Fk_Alinea3Periodo As String = "FK_Alinea3Periodo"
			Public Shared Fk_Alinea3PeriodoIntercalar As String = "FK_Alinea3PeriodoIntercalar"
			Public Shared Fk_Avaliacao As String = "FK_Avaliacao"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared Fk_SituacaoMatricula As String = "FK_SituacaoMatricula"
			Public Shared Fk_TipoAvaliacao As String = "FK_TipoAvaliacao"
			''' <summary>
			''' Grade column names are used as they stand, with no prefix change.
			''' </summary>
			Public Shared Nota1P As String = "Nota1P"
			Public Shared Nota1PDescricao As String = "Nota1PDescricao"
			Public Shared Nota1PFantasia As String = "Nota1PFantasia"
			Public Shared Nota1PIntercalar As String = "Nota1PIntercalar"
			Public Shared Nota1PIntercalarDescricao As String = "Nota1PIntercalarDescricao"
			Public Shared Nota1PIntercalarPositiva As String = "Nota1PIntercalarPositiva"
			Public Shared Nota1PPositiva As String = "Nota1PPositiva"
			Public Shared Nota2P As String = "Nota2P"
			Public Shared Nota2PDescricao As String = "Nota2PDescricao"
			Public Shared Nota2PFantasia As String = "Nota2PFantasia"
			Public Shared Nota2PIntercalar As String = "Nota2PIntercalar"
			Public Shared Nota2PIntercalarDescricao As String = "Nota2PIntercalarDescricao"
			Public Shared Nota2PIntercalarPositiva As String = "Nota2PIntercalarPositiva"
			Public Shared Nota2PPositiva As String = "Nota2PPositiva"
			Public Shared Nota3P As String = "Nota3P"
			Public Shared Nota3PDescricao As String = "Nota3PDescricao"
			Public Shared Nota3PFantasia As String = "Nota3PFantasia"
			Public Shared Nota3PIntercalar As String = "Nota3PIntercalar"
			Public Shared Nota3PIntercalarDescricao As String = "Nota3PIntercalarDescricao"
			Public Shared Nota3PIntercalarPositiva As String = "Nota3PIntercalarPositiva"
			Public Shared Nota3PPositiva As String = "Nota3PPositiva"
			''' <summary>
			''' Ordem keeps the same name in the field and in the string.
			''' </summary>
			Public Shared Ordem As String = "Ordem"
			Public Shared AulasAssistidas1P As String = "AulasAssistidas1P"
			Public Shared AulasDadas1P As String = "AulasDadas1P"
			Public Shared AulasPrevistas1P As String = "AulasPrevistas1P"
			Public Shared AulasAssistidas2P As String = "AulasAssistidas2P"
			Public Shared AulasDadas2P As String = "AulasDadas2P"
			Public Shared AulasPrevistas2P As String = "AulasPrevistas2P"
			Public Shared AulasAssistidas3P As String = "AulasAssistidas3P"
			Public Shared AulasDadas3P As String = "AulasDadas3P"
			''' <summary>
			''' The last name. Its position in this list has no effect, since the properties look
			''' columns up by name.
			''' </summary>
			Public Shared AulasPrevistas3P As String = "AulasPrevistas3P"
		End Structure
#End Region
	End Class
End Namespace
