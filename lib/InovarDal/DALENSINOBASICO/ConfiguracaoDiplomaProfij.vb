Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_ConfiguracaoDiplomaProfij table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ConfiguracaoDiplomaProfij
		Inherits ActiveRecord(Of ConfiguracaoDiplomaProfij)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Runs the three setup steps in a fixed order: build or reuse the shared table schema,
		''' apply column defaults through SetDefaults, then flag the instance as new. The schema
		''' must exist first because the default and value calls look columns up by the names
		''' defined in GetTableSchema; reordering so that SetDefaults ran before SetSQLProps could
		''' leave those lookups with no columns on the first use of the class.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults. With True it
		''' calls ForceDefaults instead, and with False neither SetDefaults nor ForceDefaults runs,
		''' so the new record keeps whatever values the base class starts with. Either way the
		''' record ends flagged as new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Only an indirection to the inherited SetDefaults. It is shared by the parameterless, key
		''' and column/value constructors, so changing the default step here changes all three at
		''' once.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Builds the schema and applies defaults first, then overwrites the columns with the row
		''' whose primary key equals keyID. The key is the identity column
		''' PK_ConfiguracaoDiplomaProfij at index 0. No MarkNew call is made here, so the record's
		''' new/loaded state is whatever LoadByKey leaves.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column rather than the key. Passing a name from the Columns
		''' structure, for example Columns.NamePositionX, keeps the string in step with the column
		''' names registered in GetTableSchema; a name not in that list has no matching column.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared, so it works on class-wide state. Every constructor and the Schema property route
		''' through here. After the first successful build, GetTableSchema only checks
		''' IsSchemaInitialized and returns, so repeated construction does not rebuild the 45 column
		''' definitions.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor used by CreateQuery and by every typed column property. It tests
		''' BaseSchema for Nothing rather than the initialised flag, but the rebuild is still
		''' guarded inside GetTableSchema, so calling it many times yields the same table object.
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
		''' Builds the table definition once per process and publishes it in two places: BaseSchema
		''' for this class and the provider's schema list. Columns are added one by one, and the
		''' order of the Add calls fixes each column's index. The typed column properties read
		''' Schema.Columns(0) to Schema.Columns(44) by position, so inserting, removing or moving a
		''' block here shifts those indices and makes the typed accessors return the wrong column.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name and provider name here must match the ones passed to AddSchema at
				' the end of this method. The provider is resolved by name through
				' DataService.GetInstance, so this line depends on a provider registered as
				' SubSonicProviderEnsinoBasico.
				Dim schema As New TableSchema.Table("D_ConfiguracaoDiplomaProfij", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				' A fresh, empty collection, so the first Add lands at index 0 and each later Add
				' takes the next index.
				schema.Columns = New TableSchema.TableColumnCollection()
				' The owner name is set so that queries built from this schema can qualify the
				' table as dbo.D_ConfiguracaoDiplomaProfij.
				schema.SchemaName = "dbo"

				' Index 0 and the only primary key. AutoIncrement marks it as database-generated,
				' and IsNullable False means a stored row always carries a value. The column name
				' is spelled with an upper-case "PK", matching the string in the Columns
				' structure.
				Dim colvarPk_ConfiguracaoDiplomaProfij As New TableSchema.TableColumn(schema)
				colvarPk_ConfiguracaoDiplomaProfij.ColumnName = "PK_ConfiguracaoDiplomaProfij"
				colvarPk_ConfiguracaoDiplomaProfij.DataType = DbType.Int32
				' MaxLength has no meaning for Int32. Every column in this table is Int32, and all
				' 45 set it to 0.
				colvarPk_ConfiguracaoDiplomaProfij.MaxLength = 0
				colvarPk_ConfiguracaoDiplomaProfij.AutoIncrement = True
				colvarPk_ConfiguracaoDiplomaProfij.IsNullable = False
				colvarPk_ConfiguracaoDiplomaProfij.IsPrimaryKey = True
				colvarPk_ConfiguracaoDiplomaProfij.IsForeignKey = False
				colvarPk_ConfiguracaoDiplomaProfij.IsReadOnly = False
				schema.Columns.Add(colvarPk_ConfiguracaoDiplomaProfij)

				' Index 1, the first of 44 non-key columns. All 44 share one shape: nullable
				' Int32, no identity, not a key and writable. They come in X-then-Y pairs, so each
				' X sits at an odd index and its Y at the next even one.
				Dim colvarAcademicYearPositionX As New TableSchema.TableColumn(schema)
				colvarAcademicYearPositionX.ColumnName = "AcademicYearPositionX"
				colvarAcademicYearPositionX.DataType = DbType.Int32
				colvarAcademicYearPositionX.MaxLength = 0
				colvarAcademicYearPositionX.AutoIncrement = False
				colvarAcademicYearPositionX.IsNullable = True
				colvarAcademicYearPositionX.IsPrimaryKey = False
				colvarAcademicYearPositionX.IsForeignKey = False
				colvarAcademicYearPositionX.IsReadOnly = False
				schema.Columns.Add(colvarAcademicYearPositionX)

				' Index 2, the Y half of the pair begun at index 1. Nullable like its X partner,
				' so the row may hold a null here even when X is set.
				Dim colvarAcademicYearPositionY As New TableSchema.TableColumn(schema)
				colvarAcademicYearPositionY.ColumnName = "AcademicYearPositionY"
				colvarAcademicYearPositionY.DataType = DbType.Int32
				colvarAcademicYearPositionY.MaxLength = 0
				colvarAcademicYearPositionY.AutoIncrement = False
				colvarAcademicYearPositionY.IsNullable = True
				colvarAcademicYearPositionY.IsPrimaryKey = False
				colvarAcademicYearPositionY.IsForeignKey = False
				colvarAcademicYearPositionY.IsReadOnly = False
				schema.Columns.Add(colvarAcademicYearPositionY)

				' Index 3. It opens the PartOne pair, which is followed directly by the PartTow
				' pair at indices 5 and 6.
				Dim colvarApprovingAuthorityPositionPartOneX As New TableSchema.TableColumn(schema)
				colvarApprovingAuthorityPositionPartOneX.ColumnName = "ApprovingAuthorityPositionPartOneX"
				colvarApprovingAuthorityPositionPartOneX.DataType = DbType.Int32
				colvarApprovingAuthorityPositionPartOneX.MaxLength = 0
				colvarApprovingAuthorityPositionPartOneX.AutoIncrement = False
				colvarApprovingAuthorityPositionPartOneX.IsNullable = True
				colvarApprovingAuthorityPositionPartOneX.IsPrimaryKey = False
				colvarApprovingAuthorityPositionPartOneX.IsForeignKey = False
				colvarApprovingAuthorityPositionPartOneX.IsReadOnly = False
				schema.Columns.Add(colvarApprovingAuthorityPositionPartOneX)

				' Index 4, the Y column of the PartOne pair.
				Dim colvarApprovingAuthorityPositionPartOneY As New TableSchema.TableColumn(schema)
				colvarApprovingAuthorityPositionPartOneY.ColumnName = "ApprovingAuthorityPositionPartOneY"
				colvarApprovingAuthorityPositionPartOneY.DataType = DbType.Int32
				colvarApprovingAuthorityPositionPartOneY.MaxLength = 0
				colvarApprovingAuthorityPositionPartOneY.AutoIncrement = False
				colvarApprovingAuthorityPositionPartOneY.IsNullable = True
				colvarApprovingAuthorityPositionPartOneY.IsPrimaryKey = False
				colvarApprovingAuthorityPositionPartOneY.IsForeignKey = False
				colvarApprovingAuthorityPositionPartOneY.IsReadOnly = False
				schema.Columns.Add(colvarApprovingAuthorityPositionPartOneY)

				' Index 5. The "PartTow" spelling is part of the real column name and must match
				' the Columns structure string exactly, or reads and writes by name will not find
				' it.
				Dim colvarApprovingAuthorityPositionPartTowX As New TableSchema.TableColumn(schema)
				colvarApprovingAuthorityPositionPartTowX.ColumnName = "ApprovingAuthorityPositionPartTowX"
				colvarApprovingAuthorityPositionPartTowX.DataType = DbType.Int32
				colvarApprovingAuthorityPositionPartTowX.MaxLength = 0
				colvarApprovingAuthorityPositionPartTowX.AutoIncrement = False
				colvarApprovingAuthorityPositionPartTowX.IsNullable = True
				colvarApprovingAuthorityPositionPartTowX.IsPrimaryKey = False
				colvarApprovingAuthorityPositionPartTowX.IsForeignKey = False
				colvarApprovingAuthorityPositionPartTowX.IsReadOnly = False
				schema.Columns.Add(colvarApprovingAuthorityPositionPartTowX)

				' Index 6, the Y column of the PartTow pair and the last of the four
				' ApprovingAuthority columns.
				Dim colvarApprovingAuthorityPositionPartTowY As New TableSchema.TableColumn(schema)
				colvarApprovingAuthorityPositionPartTowY.ColumnName = "ApprovingAuthorityPositionPartTowY"
				colvarApprovingAuthorityPositionPartTowY.DataType = DbType.Int32
				colvarApprovingAuthorityPositionPartTowY.MaxLength = 0
				colvarApprovingAuthorityPositionPartTowY.AutoIncrement = False
				colvarApprovingAuthorityPositionPartTowY.IsNullable = True
				colvarApprovingAuthorityPositionPartTowY.IsPrimaryKey = False
				colvarApprovingAuthorityPositionPartTowY.IsForeignKey = False
				colvarApprovingAuthorityPositionPartTowY.IsReadOnly = False
				schema.Columns.Add(colvarApprovingAuthorityPositionPartTowY)

				' Index 7, X of the BirthDate pair.
				Dim colvarBirthDatePositionX As New TableSchema.TableColumn(schema)
				colvarBirthDatePositionX.ColumnName = "BirthDatePositionX"
				colvarBirthDatePositionX.DataType = DbType.Int32
				colvarBirthDatePositionX.MaxLength = 0
				colvarBirthDatePositionX.AutoIncrement = False
				colvarBirthDatePositionX.IsNullable = True
				colvarBirthDatePositionX.IsPrimaryKey = False
				colvarBirthDatePositionX.IsForeignKey = False
				colvarBirthDatePositionX.IsReadOnly = False
				schema.Columns.Add(colvarBirthDatePositionX)

				' Index 8, Y of the BirthDate pair.
				Dim colvarBirthDatePositionY As New TableSchema.TableColumn(schema)
				colvarBirthDatePositionY.ColumnName = "BirthDatePositionY"
				colvarBirthDatePositionY.DataType = DbType.Int32
				colvarBirthDatePositionY.MaxLength = 0
				colvarBirthDatePositionY.AutoIncrement = False
				colvarBirthDatePositionY.IsNullable = True
				colvarBirthDatePositionY.IsPrimaryKey = False
				colvarBirthDatePositionY.IsForeignKey = False
				colvarBirthDatePositionY.IsReadOnly = False
				schema.Columns.Add(colvarBirthDatePositionY)

				' Index 9, X of the CertificateNumber pair.
				Dim colvarCertificateNumberPositionX As New TableSchema.TableColumn(schema)
				colvarCertificateNumberPositionX.ColumnName = "CertificateNumberPositionX"
				colvarCertificateNumberPositionX.DataType = DbType.Int32
				colvarCertificateNumberPositionX.MaxLength = 0
				colvarCertificateNumberPositionX.AutoIncrement = False
				colvarCertificateNumberPositionX.IsNullable = True
				colvarCertificateNumberPositionX.IsPrimaryKey = False
				colvarCertificateNumberPositionX.IsForeignKey = False
				colvarCertificateNumberPositionX.IsReadOnly = False
				schema.Columns.Add(colvarCertificateNumberPositionX)

				' Index 10, Y of the CertificateNumber pair.
				Dim colvarCertificateNumberPositionY As New TableSchema.TableColumn(schema)
				colvarCertificateNumberPositionY.ColumnName = "CertificateNumberPositionY"
				colvarCertificateNumberPositionY.DataType = DbType.Int32
				colvarCertificateNumberPositionY.MaxLength = 0
				colvarCertificateNumberPositionY.AutoIncrement = False
				colvarCertificateNumberPositionY.IsNullable = True
				colvarCertificateNumberPositionY.IsPrimaryKey = False
				colvarCertificateNumberPositionY.IsForeignKey = False
				colvarCertificateNumberPositionY.IsReadOnly = False
				schema.Columns.Add(colvarCertificateNumberPositionY)

				' Index 11. It begins three consecutive Course pairs (Level, Name, Type) spanning
				' indices 11 to 16.
				Dim colvarCourseLevelPositionX As New TableSchema.TableColumn(schema)
				colvarCourseLevelPositionX.ColumnName = "CourseLevelPositionX"
				colvarCourseLevelPositionX.DataType = DbType.Int32
				colvarCourseLevelPositionX.MaxLength = 0
				colvarCourseLevelPositionX.AutoIncrement = False
				colvarCourseLevelPositionX.IsNullable = True
				colvarCourseLevelPositionX.IsPrimaryKey = False
				colvarCourseLevelPositionX.IsForeignKey = False
				colvarCourseLevelPositionX.IsReadOnly = False
				schema.Columns.Add(colvarCourseLevelPositionX)

				' Index 12, Y of the CourseLevel pair.
				Dim colvarCourseLevelPositionY As New TableSchema.TableColumn(schema)
				colvarCourseLevelPositionY.ColumnName = "CourseLevelPositionY"
				colvarCourseLevelPositionY.DataType = DbType.Int32
				colvarCourseLevelPositionY.MaxLength = 0
				colvarCourseLevelPositionY.AutoIncrement = False
				colvarCourseLevelPositionY.IsNullable = True
				colvarCourseLevelPositionY.IsPrimaryKey = False
				colvarCourseLevelPositionY.IsForeignKey = False
				colvarCourseLevelPositionY.IsReadOnly = False
				schema.Columns.Add(colvarCourseLevelPositionY)

				' Index 13, X of the CourseName pair.
				Dim colvarCourseNamePositionX As New TableSchema.TableColumn(schema)
				colvarCourseNamePositionX.ColumnName = "CourseNamePositionX"
				colvarCourseNamePositionX.DataType = DbType.Int32
				colvarCourseNamePositionX.MaxLength = 0
				colvarCourseNamePositionX.AutoIncrement = False
				colvarCourseNamePositionX.IsNullable = True
				colvarCourseNamePositionX.IsPrimaryKey = False
				colvarCourseNamePositionX.IsForeignKey = False
				colvarCourseNamePositionX.IsReadOnly = False
				schema.Columns.Add(colvarCourseNamePositionX)

				' Index 14, Y of the CourseName pair.
				Dim colvarCourseNamePositionY As New TableSchema.TableColumn(schema)
				colvarCourseNamePositionY.ColumnName = "CourseNamePositionY"
				colvarCourseNamePositionY.DataType = DbType.Int32
				colvarCourseNamePositionY.MaxLength = 0
				colvarCourseNamePositionY.AutoIncrement = False
				colvarCourseNamePositionY.IsNullable = True
				colvarCourseNamePositionY.IsPrimaryKey = False
				colvarCourseNamePositionY.IsForeignKey = False
				colvarCourseNamePositionY.IsReadOnly = False
				schema.Columns.Add(colvarCourseNamePositionY)

				' Index 15, X of the CourseType pair.
				Dim colvarCourseTypePositionX As New TableSchema.TableColumn(schema)
				colvarCourseTypePositionX.ColumnName = "CourseTypePositionX"
				colvarCourseTypePositionX.DataType = DbType.Int32
				colvarCourseTypePositionX.MaxLength = 0
				colvarCourseTypePositionX.AutoIncrement = False
				colvarCourseTypePositionX.IsNullable = True
				colvarCourseTypePositionX.IsPrimaryKey = False
				colvarCourseTypePositionX.IsForeignKey = False
				colvarCourseTypePositionX.IsReadOnly = False
				schema.Columns.Add(colvarCourseTypePositionX)

				' Index 16, Y of the CourseType pair and the end of the Course group.
				Dim colvarCourseTypePositionY As New TableSchema.TableColumn(schema)
				colvarCourseTypePositionY.ColumnName = "CourseTypePositionY"
				colvarCourseTypePositionY.DataType = DbType.Int32
				colvarCourseTypePositionY.MaxLength = 0
				colvarCourseTypePositionY.AutoIncrement = False
				colvarCourseTypePositionY.IsNullable = True
				colvarCourseTypePositionY.IsPrimaryKey = False
				colvarCourseTypePositionY.IsForeignKey = False
				colvarCourseTypePositionY.IsReadOnly = False
				schema.Columns.Add(colvarCourseTypePositionY)

				' Index 17. It opens the DateOfConclusion group of three pairs (Day, Mounth, Year)
				' at indices 17 to 22, so each part of that date has its own X and Y columns.
				Dim colvarDateOfConclusionPositionDayX As New TableSchema.TableColumn(schema)
				colvarDateOfConclusionPositionDayX.ColumnName = "DateOfConclusionPositionDayX"
				colvarDateOfConclusionPositionDayX.DataType = DbType.Int32
				colvarDateOfConclusionPositionDayX.MaxLength = 0
				colvarDateOfConclusionPositionDayX.AutoIncrement = False
				colvarDateOfConclusionPositionDayX.IsNullable = True
				colvarDateOfConclusionPositionDayX.IsPrimaryKey = False
				colvarDateOfConclusionPositionDayX.IsForeignKey = False
				colvarDateOfConclusionPositionDayX.IsReadOnly = False
				schema.Columns.Add(colvarDateOfConclusionPositionDayX)

				' Index 18, Y of the Day pair.
				Dim colvarDateOfConclusionPositionDayY As New TableSchema.TableColumn(schema)
				colvarDateOfConclusionPositionDayY.ColumnName = "DateOfConclusionPositionDayY"
				colvarDateOfConclusionPositionDayY.DataType = DbType.Int32
				colvarDateOfConclusionPositionDayY.MaxLength = 0
				colvarDateOfConclusionPositionDayY.AutoIncrement = False
				colvarDateOfConclusionPositionDayY.IsNullable = True
				colvarDateOfConclusionPositionDayY.IsPrimaryKey = False
				colvarDateOfConclusionPositionDayY.IsForeignKey = False
				colvarDateOfConclusionPositionDayY.IsReadOnly = False
				schema.Columns.Add(colvarDateOfConclusionPositionDayY)

				' Index 19. The "Mounth" spelling is the stored column name and is repeated
				' verbatim in the Columns structure and the property names.
				Dim colvarDateOfConclusionPositionMounthX As New TableSchema.TableColumn(schema)
				colvarDateOfConclusionPositionMounthX.ColumnName = "DateOfConclusionPositionMounthX"
				colvarDateOfConclusionPositionMounthX.DataType = DbType.Int32
				colvarDateOfConclusionPositionMounthX.MaxLength = 0
				colvarDateOfConclusionPositionMounthX.AutoIncrement = False
				colvarDateOfConclusionPositionMounthX.IsNullable = True
				colvarDateOfConclusionPositionMounthX.IsPrimaryKey = False
				colvarDateOfConclusionPositionMounthX.IsForeignKey = False
				colvarDateOfConclusionPositionMounthX.IsReadOnly = False
				schema.Columns.Add(colvarDateOfConclusionPositionMounthX)

				' Index 20, Y of the Mounth pair.
				Dim colvarDateOfConclusionPositionMounthY As New TableSchema.TableColumn(schema)
				colvarDateOfConclusionPositionMounthY.ColumnName = "DateOfConclusionPositionMounthY"
				colvarDateOfConclusionPositionMounthY.DataType = DbType.Int32
				colvarDateOfConclusionPositionMounthY.MaxLength = 0
				colvarDateOfConclusionPositionMounthY.AutoIncrement = False
				colvarDateOfConclusionPositionMounthY.IsNullable = True
				colvarDateOfConclusionPositionMounthY.IsPrimaryKey = False
				colvarDateOfConclusionPositionMounthY.IsForeignKey = False
				colvarDateOfConclusionPositionMounthY.IsReadOnly = False
				schema.Columns.Add(colvarDateOfConclusionPositionMounthY)

				' Index 21, X of the Year pair.
				Dim colvarDateOfConclusionPositionYearX As New TableSchema.TableColumn(schema)
				colvarDateOfConclusionPositionYearX.ColumnName = "DateOfConclusionPositionYearX"
				colvarDateOfConclusionPositionYearX.DataType = DbType.Int32
				colvarDateOfConclusionPositionYearX.MaxLength = 0
				colvarDateOfConclusionPositionYearX.AutoIncrement = False
				colvarDateOfConclusionPositionYearX.IsNullable = True
				colvarDateOfConclusionPositionYearX.IsPrimaryKey = False
				colvarDateOfConclusionPositionYearX.IsForeignKey = False
				colvarDateOfConclusionPositionYearX.IsReadOnly = False
				schema.Columns.Add(colvarDateOfConclusionPositionYearX)

				' Index 22, Y of the Year pair and the last DateOfConclusion column.
				Dim colvarDateOfConclusionPositionYearY As New TableSchema.TableColumn(schema)
				colvarDateOfConclusionPositionYearY.ColumnName = "DateOfConclusionPositionYearY"
				colvarDateOfConclusionPositionYearY.DataType = DbType.Int32
				colvarDateOfConclusionPositionYearY.MaxLength = 0
				colvarDateOfConclusionPositionYearY.AutoIncrement = False
				colvarDateOfConclusionPositionYearY.IsNullable = True
				colvarDateOfConclusionPositionYearY.IsPrimaryKey = False
				colvarDateOfConclusionPositionYearY.IsForeignKey = False
				colvarDateOfConclusionPositionYearY.IsReadOnly = False
				schema.Columns.Add(colvarDateOfConclusionPositionYearY)

				' Index 23. The numeric and text FinalAverage pairs are kept as two separate
				' coordinate pairs (23/24 and 25/26), so each has its own X and Y.
				Dim colvarFinalAverageNumericPositionX As New TableSchema.TableColumn(schema)
				colvarFinalAverageNumericPositionX.ColumnName = "FinalAverageNumericPositionX"
				colvarFinalAverageNumericPositionX.DataType = DbType.Int32
				colvarFinalAverageNumericPositionX.MaxLength = 0
				colvarFinalAverageNumericPositionX.AutoIncrement = False
				colvarFinalAverageNumericPositionX.IsNullable = True
				colvarFinalAverageNumericPositionX.IsPrimaryKey = False
				colvarFinalAverageNumericPositionX.IsForeignKey = False
				colvarFinalAverageNumericPositionX.IsReadOnly = False
				schema.Columns.Add(colvarFinalAverageNumericPositionX)

				' Index 24, Y of the FinalAverageNumeric pair.
				Dim colvarFinalAverageNumericPositionY As New TableSchema.TableColumn(schema)
				colvarFinalAverageNumericPositionY.ColumnName = "FinalAverageNumericPositionY"
				colvarFinalAverageNumericPositionY.DataType = DbType.Int32
				colvarFinalAverageNumericPositionY.MaxLength = 0
				colvarFinalAverageNumericPositionY.AutoIncrement = False
				colvarFinalAverageNumericPositionY.IsNullable = True
				colvarFinalAverageNumericPositionY.IsPrimaryKey = False
				colvarFinalAverageNumericPositionY.IsForeignKey = False
				colvarFinalAverageNumericPositionY.IsReadOnly = False
				schema.Columns.Add(colvarFinalAverageNumericPositionY)

				' Index 25, X of the FinalAverageText pair.
				Dim colvarFinalAverageTextPositionX As New TableSchema.TableColumn(schema)
				colvarFinalAverageTextPositionX.ColumnName = "FinalAverageTextPositionX"
				colvarFinalAverageTextPositionX.DataType = DbType.Int32
				colvarFinalAverageTextPositionX.MaxLength = 0
				colvarFinalAverageTextPositionX.AutoIncrement = False
				colvarFinalAverageTextPositionX.IsNullable = True
				colvarFinalAverageTextPositionX.IsPrimaryKey = False
				colvarFinalAverageTextPositionX.IsForeignKey = False
				colvarFinalAverageTextPositionX.IsReadOnly = False
				schema.Columns.Add(colvarFinalAverageTextPositionX)

				' Index 26, Y of the FinalAverageText pair.
				Dim colvarFinalAverageTextPositionY As New TableSchema.TableColumn(schema)
				colvarFinalAverageTextPositionY.ColumnName = "FinalAverageTextPositionY"
				colvarFinalAverageTextPositionY.DataType = DbType.Int32
				colvarFinalAverageTextPositionY.MaxLength = 0
				colvarFinalAverageTextPositionY.AutoIncrement = False
				colvarFinalAverageTextPositionY.IsNullable = True
				colvarFinalAverageTextPositionY.IsPrimaryKey = False
				colvarFinalAverageTextPositionY.IsForeignKey = False
				colvarFinalAverageTextPositionY.IsReadOnly = False
				schema.Columns.Add(colvarFinalAverageTextPositionY)

				' Index 27. It begins three IdentificationDocument pairs (Date, Local, Number) at
				' indices 27 to 32.
				Dim colvarIdentificationDocumentDatePositionX As New TableSchema.TableColumn(schema)
				colvarIdentificationDocumentDatePositionX.ColumnName = "IdentificationDocumentDatePositionX"
				colvarIdentificationDocumentDatePositionX.DataType = DbType.Int32
				colvarIdentificationDocumentDatePositionX.MaxLength = 0
				colvarIdentificationDocumentDatePositionX.AutoIncrement = False
				colvarIdentificationDocumentDatePositionX.IsNullable = True
				colvarIdentificationDocumentDatePositionX.IsPrimaryKey = False
				colvarIdentificationDocumentDatePositionX.IsForeignKey = False
				colvarIdentificationDocumentDatePositionX.IsReadOnly = False
				schema.Columns.Add(colvarIdentificationDocumentDatePositionX)

				' Index 28, Y of the IdentificationDocumentDate pair.
				Dim colvarIdentificationDocumentDatePositionY As New TableSchema.TableColumn(schema)
				colvarIdentificationDocumentDatePositionY.ColumnName = "IdentificationDocumentDatePositionY"
				colvarIdentificationDocumentDatePositionY.DataType = DbType.Int32
				colvarIdentificationDocumentDatePositionY.MaxLength = 0
				colvarIdentificationDocumentDatePositionY.AutoIncrement = False
				colvarIdentificationDocumentDatePositionY.IsNullable = True
				colvarIdentificationDocumentDatePositionY.IsPrimaryKey = False
				colvarIdentificationDocumentDatePositionY.IsForeignKey = False
				colvarIdentificationDocumentDatePositionY.IsReadOnly = False
				schema.Columns.Add(colvarIdentificationDocumentDatePositionY)

				' Index 29, X of the IdentificationDocumentLocal pair.
				Dim colvarIdentificationDocumentLocalPositionX As New TableSchema.TableColumn(schema)
				colvarIdentificationDocumentLocalPositionX.ColumnName = "IdentificationDocumentLocalPositionX"
				colvarIdentificationDocumentLocalPositionX.DataType = DbType.Int32
				colvarIdentificationDocumentLocalPositionX.MaxLength = 0
				colvarIdentificationDocumentLocalPositionX.AutoIncrement = False
				colvarIdentificationDocumentLocalPositionX.IsNullable = True
				colvarIdentificationDocumentLocalPositionX.IsPrimaryKey = False
				colvarIdentificationDocumentLocalPositionX.IsForeignKey = False
				colvarIdentificationDocumentLocalPositionX.IsReadOnly = False
				schema.Columns.Add(colvarIdentificationDocumentLocalPositionX)

				' Index 30, Y of the IdentificationDocumentLocal pair.
				Dim colvarIdentificationDocumentLocalPositionY As New TableSchema.TableColumn(schema)
				colvarIdentificationDocumentLocalPositionY.ColumnName = "IdentificationDocumentLocalPositionY"
				colvarIdentificationDocumentLocalPositionY.DataType = DbType.Int32
				colvarIdentificationDocumentLocalPositionY.MaxLength = 0
				colvarIdentificationDocumentLocalPositionY.AutoIncrement = False
				colvarIdentificationDocumentLocalPositionY.IsNullable = True
				colvarIdentificationDocumentLocalPositionY.IsPrimaryKey = False
				colvarIdentificationDocumentLocalPositionY.IsForeignKey = False
				colvarIdentificationDocumentLocalPositionY.IsReadOnly = False
				schema.Columns.Add(colvarIdentificationDocumentLocalPositionY)

				' Index 31, X of the IdentificationDocumentNumber pair.
				Dim colvarIdentificationDocumentNumberPositionX As New TableSchema.TableColumn(schema)
				colvarIdentificationDocumentNumberPositionX.ColumnName = "IdentificationDocumentNumberPositionX"
				colvarIdentificationDocumentNumberPositionX.DataType = DbType.Int32
				colvarIdentificationDocumentNumberPositionX.MaxLength = 0
				colvarIdentificationDocumentNumberPositionX.AutoIncrement = False
				colvarIdentificationDocumentNumberPositionX.IsNullable = True
				colvarIdentificationDocumentNumberPositionX.IsPrimaryKey = False
				colvarIdentificationDocumentNumberPositionX.IsForeignKey = False
				colvarIdentificationDocumentNumberPositionX.IsReadOnly = False
				schema.Columns.Add(colvarIdentificationDocumentNumberPositionX)

				' Index 32, Y of the IdentificationDocumentNumber pair.
				Dim colvarIdentificationDocumentNumberPositionY As New TableSchema.TableColumn(schema)
				colvarIdentificationDocumentNumberPositionY.ColumnName = "IdentificationDocumentNumberPositionY"
				colvarIdentificationDocumentNumberPositionY.DataType = DbType.Int32
				colvarIdentificationDocumentNumberPositionY.MaxLength = 0
				colvarIdentificationDocumentNumberPositionY.AutoIncrement = False
				colvarIdentificationDocumentNumberPositionY.IsNullable = True
				colvarIdentificationDocumentNumberPositionY.IsPrimaryKey = False
				colvarIdentificationDocumentNumberPositionY.IsForeignKey = False
				colvarIdentificationDocumentNumberPositionY.IsReadOnly = False
				schema.Columns.Add(colvarIdentificationDocumentNumberPositionY)

				' Index 33, X of the Name pair.
				Dim colvarNamePositionX As New TableSchema.TableColumn(schema)
				colvarNamePositionX.ColumnName = "NamePositionX"
				colvarNamePositionX.DataType = DbType.Int32
				colvarNamePositionX.MaxLength = 0
				colvarNamePositionX.AutoIncrement = False
				colvarNamePositionX.IsNullable = True
				colvarNamePositionX.IsPrimaryKey = False
				colvarNamePositionX.IsForeignKey = False
				colvarNamePositionX.IsReadOnly = False
				schema.Columns.Add(colvarNamePositionX)

				' Index 34, Y of the Name pair.
				Dim colvarNamePositionY As New TableSchema.TableColumn(schema)
				colvarNamePositionY.ColumnName = "NamePositionY"
				colvarNamePositionY.DataType = DbType.Int32
				colvarNamePositionY.MaxLength = 0
				colvarNamePositionY.AutoIncrement = False
				colvarNamePositionY.IsNullable = True
				colvarNamePositionY.IsPrimaryKey = False
				colvarNamePositionY.IsForeignKey = False
				colvarNamePositionY.IsReadOnly = False
				schema.Columns.Add(colvarNamePositionY)

				' Index 35, X of the Parish pair.
				Dim colvarParishPositionX As New TableSchema.TableColumn(schema)
				colvarParishPositionX.ColumnName = "ParishPositionX"
				colvarParishPositionX.DataType = DbType.Int32
				colvarParishPositionX.MaxLength = 0
				colvarParishPositionX.AutoIncrement = False
				colvarParishPositionX.IsNullable = True
				colvarParishPositionX.IsPrimaryKey = False
				colvarParishPositionX.IsForeignKey = False
				colvarParishPositionX.IsReadOnly = False
				schema.Columns.Add(colvarParishPositionX)

				' Index 36, Y of the Parish pair.
				Dim colvarParishPositionY As New TableSchema.TableColumn(schema)
				colvarParishPositionY.ColumnName = "ParishPositionY"
				colvarParishPositionY.DataType = DbType.Int32
				colvarParishPositionY.MaxLength = 0
				colvarParishPositionY.AutoIncrement = False
				colvarParishPositionY.IsNullable = True
				colvarParishPositionY.IsPrimaryKey = False
				colvarParishPositionY.IsForeignKey = False
				colvarParishPositionY.IsReadOnly = False
				schema.Columns.Add(colvarParishPositionY)

				' Index 37, X of the SchoolName pair.
				Dim colvarSchoolNamePositionX As New TableSchema.TableColumn(schema)
				colvarSchoolNamePositionX.ColumnName = "SchoolNamePositionX"
				colvarSchoolNamePositionX.DataType = DbType.Int32
				colvarSchoolNamePositionX.MaxLength = 0
				colvarSchoolNamePositionX.AutoIncrement = False
				colvarSchoolNamePositionX.IsNullable = True
				colvarSchoolNamePositionX.IsPrimaryKey = False
				colvarSchoolNamePositionX.IsForeignKey = False
				colvarSchoolNamePositionX.IsReadOnly = False
				schema.Columns.Add(colvarSchoolNamePositionX)

				' Index 38, Y of the SchoolName pair.
				Dim colvarSchoolNamePositionY As New TableSchema.TableColumn(schema)
				colvarSchoolNamePositionY.ColumnName = "SchoolNamePositionY"
				colvarSchoolNamePositionY.DataType = DbType.Int32
				colvarSchoolNamePositionY.MaxLength = 0
				colvarSchoolNamePositionY.AutoIncrement = False
				colvarSchoolNamePositionY.IsNullable = True
				colvarSchoolNamePositionY.IsPrimaryKey = False
				colvarSchoolNamePositionY.IsForeignKey = False
				colvarSchoolNamePositionY.IsReadOnly = False
				schema.Columns.Add(colvarSchoolNamePositionY)

				' Index 39, X of the Serie pair.
				Dim colvarSeriePositionX As New TableSchema.TableColumn(schema)
				colvarSeriePositionX.ColumnName = "SeriePositionX"
				colvarSeriePositionX.DataType = DbType.Int32
				colvarSeriePositionX.MaxLength = 0
				colvarSeriePositionX.AutoIncrement = False
				colvarSeriePositionX.IsNullable = True
				colvarSeriePositionX.IsPrimaryKey = False
				colvarSeriePositionX.IsForeignKey = False
				colvarSeriePositionX.IsReadOnly = False
				schema.Columns.Add(colvarSeriePositionX)

				' Index 40, Y of the Serie pair.
				Dim colvarSeriePositionY As New TableSchema.TableColumn(schema)
				colvarSeriePositionY.ColumnName = "SeriePositionY"
				colvarSeriePositionY.DataType = DbType.Int32
				colvarSeriePositionY.MaxLength = 0
				colvarSeriePositionY.AutoIncrement = False
				colvarSeriePositionY.IsNullable = True
				colvarSeriePositionY.IsPrimaryKey = False
				colvarSeriePositionY.IsForeignKey = False
				colvarSeriePositionY.IsReadOnly = False
				schema.Columns.Add(colvarSeriePositionY)

				' Index 41, X of the Sheet pair.
				Dim colvarSheetPositionX As New TableSchema.TableColumn(schema)
				colvarSheetPositionX.ColumnName = "SheetPositionX"
				colvarSheetPositionX.DataType = DbType.Int32
				colvarSheetPositionX.MaxLength = 0
				colvarSheetPositionX.AutoIncrement = False
				colvarSheetPositionX.IsNullable = True
				colvarSheetPositionX.IsPrimaryKey = False
				colvarSheetPositionX.IsForeignKey = False
				colvarSheetPositionX.IsReadOnly = False
				schema.Columns.Add(colvarSheetPositionX)

				' Index 42, Y of the Sheet pair.
				Dim colvarSheetPositionY As New TableSchema.TableColumn(schema)
				colvarSheetPositionY.ColumnName = "SheetPositionY"
				colvarSheetPositionY.DataType = DbType.Int32
				colvarSheetPositionY.MaxLength = 0
				colvarSheetPositionY.AutoIncrement = False
				colvarSheetPositionY.IsNullable = True
				colvarSheetPositionY.IsPrimaryKey = False
				colvarSheetPositionY.IsForeignKey = False
				colvarSheetPositionY.IsReadOnly = False
				schema.Columns.Add(colvarSheetPositionY)

				' Index 43, X of the Town pair.
				Dim colvarTownPositionX As New TableSchema.TableColumn(schema)
				colvarTownPositionX.ColumnName = "TownPositionX"
				colvarTownPositionX.DataType = DbType.Int32
				colvarTownPositionX.MaxLength = 0
				colvarTownPositionX.AutoIncrement = False
				colvarTownPositionX.IsNullable = True
				colvarTownPositionX.IsPrimaryKey = False
				colvarTownPositionX.IsForeignKey = False
				colvarTownPositionX.IsReadOnly = False
				schema.Columns.Add(colvarTownPositionX)

				' Index 44, the last column added. It is the highest index read by the typed
				' column properties, giving 45 columns in total (the key plus 22 pairs).
				Dim colvarTownPositionY As New TableSchema.TableColumn(schema)
				colvarTownPositionY.ColumnName = "TownPositionY"
				colvarTownPositionY.DataType = DbType.Int32
				colvarTownPositionY.MaxLength = 0
				colvarTownPositionY.AutoIncrement = False
				colvarTownPositionY.IsNullable = True
				colvarTownPositionY.IsPrimaryKey = False
				colvarTownPositionY.IsForeignKey = False
				colvarTownPositionY.IsReadOnly = False
				schema.Columns.Add(colvarTownPositionY)

				' Publishing to BaseSchema makes the Schema property return this object from now
				' on instead of calling SetSQLProps again. It is set only after all 45 columns are
				' added, so callers never see a partly built column list through BaseSchema.
				BaseSchema = schema
				' Registers the same table object with the named provider under the table name
				' used at construction, so lookups made through the provider by table name get
				' this definition.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_ConfiguracaoDiplomaProfij", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through the Schema property rather than BaseSchema, so calling it before any
		''' instance exists still triggers the one-time schema build.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML attribute name uses "Pk_" while the database column is
		''' "PK_ConfiguracaoDiplomaProfij". Unlike the other 44 properties, this one reads the value
		''' as a plain Integer with no null branch and has no HasValue companion, matching the
		''' non-nullable identity column.
		''' </summary>
		<XmlAttribute("Pk_ConfiguracaoDiplomaProfij")> _
		Public Property Pk_ConfiguracaoDiplomaProfij() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ConfiguracaoDiplomaProfij)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ConfiguracaoDiplomaProfij, value)
			End Set
		End Property

		''' <summary>
		''' The getter maps a null column to 0, so 0 here can mean either "stored as 0" or "no
		''' value". AcademicYearPositionXHasValue is the only way to tell the two apart; for
		''' example, a null column reads as 0 with HasValue False, and a stored 0 reads as 0 with
		''' HasValue True.
		''' </summary>
		<XmlAttribute("AcademicYearPositionX")> _
		Public Property AcademicYearPositionX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AcademicYearPositionX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' The setter performs no range check, so any Int32, negative values included, goes
				' to the column. After any assignment the column is non-null, so
				' AcademicYearPositionXHasValue becomes True even when the value assigned is 0.
				SetColumnValue(Columns.AcademicYearPositionX, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so only the value property is serialized. A null column is written as
		''' 0 by the getter, and reading that XML back calls the setter with 0, so a null X position
		''' comes back as a stored 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property AcademicYearPositionXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AcademicYearPositionX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read first so that a True assignment can tell "already set"
				' from "null". Trace: null plus True stores 0; 150 plus True leaves 150; any value
				' plus False stores null. Assigning True never overwrites an existing coordinate.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AcademicYearPositionX)
				If Not value Then
					SetColumnValue(Columns.AcademicYearPositionX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AcademicYearPositionX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 reading as its X partner, but tracked on its own. A row can have X set
		''' and Y null; in that case this property reads 0 and AcademicYearPositionYHasValue is
		''' False.
		''' </summary>
		<XmlAttribute("AcademicYearPositionY")> _
		Public Property AcademicYearPositionY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AcademicYearPositionY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AcademicYearPositionY, value)
			End Set
		End Property

		''' <summary>
		''' Setting this to False clears only the Y column; the X column at index 1 is untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property AcademicYearPositionYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AcademicYearPositionY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AcademicYearPositionY)
				If Not value Then
					SetColumnValue(Columns.AcademicYearPositionY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AcademicYearPositionY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads column index 3 by name through Columns.ApprovingAuthorityPositionPartOneX. A null
		''' stored value comes back as 0, the same result as a stored 0.
		''' </summary>
		<XmlAttribute("ApprovingAuthorityPositionPartOneX")> _
		Public Property ApprovingAuthorityPositionPartOneX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ApprovingAuthorityPositionPartOneX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.ApprovingAuthorityPositionPartOneX, value)
			End Set
		End Property

		''' <summary>
		''' A True assignment on a null column seeds it with 0 rather than leaving it null, so code
		''' that only flips HasValue to True gets a position of 0 until a real value is assigned.
		''' </summary>
		<XmlIgnore()> _
		Public Property ApprovingAuthorityPositionPartOneXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.ApprovingAuthorityPositionPartOneX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ApprovingAuthorityPositionPartOneX)
				If Not value Then
					SetColumnValue(Columns.ApprovingAuthorityPositionPartOneX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ApprovingAuthorityPositionPartOneX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Y partner of the PartOne X property. Null maps to 0 in the getter, and writing through
		''' the setter makes the column non-null.
		''' </summary>
		<XmlAttribute("ApprovingAuthorityPositionPartOneY")> _
		Public Property ApprovingAuthorityPositionPartOneY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ApprovingAuthorityPositionPartOneY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.ApprovingAuthorityPositionPartOneY, value)
			End Set
		End Property

		''' <summary>
		''' The getter only compares the raw nullable value with Nothing; it never converts null to
		''' 0 the way the value property does.
		''' </summary>
		<XmlIgnore()> _
		Public Property ApprovingAuthorityPositionPartOneYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.ApprovingAuthorityPositionPartOneY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ApprovingAuthorityPositionPartOneY)
				If Not value Then
					SetColumnValue(Columns.ApprovingAuthorityPositionPartOneY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ApprovingAuthorityPositionPartOneY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads and writes the column whose name keeps the "Tow" spelling; the property and
		''' Columns field share that spelling, so a rename has to change all three together with the
		''' stored column.
		''' </summary>
		<XmlAttribute("ApprovingAuthorityPositionPartTowX")> _
		Public Property ApprovingAuthorityPositionPartTowX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ApprovingAuthorityPositionPartTowX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.ApprovingAuthorityPositionPartTowX, value)
			End Set
		End Property

		''' <summary>
		''' False stores a database null in the PartTow X column. True on an already non-null column
		''' is a no-op, so the existing coordinate survives.
		''' </summary>
		<XmlIgnore()> _
		Public Property ApprovingAuthorityPositionPartTowXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.ApprovingAuthorityPositionPartTowX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ApprovingAuthorityPositionPartTowX)
				If Not value Then
					SetColumnValue(Columns.ApprovingAuthorityPositionPartTowX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ApprovingAuthorityPositionPartTowX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Y half of the PartTow pair; a null returns 0 through the Else-less path above the Value
		''' read.
		''' </summary>
		<XmlAttribute("ApprovingAuthorityPositionPartTowY")> _
		Public Property ApprovingAuthorityPositionPartTowY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ApprovingAuthorityPositionPartTowY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.ApprovingAuthorityPositionPartTowY, value)
			End Set
		End Property

		''' <summary>
		''' Companion flag for PartTow Y; like every HasValue property here it is skipped by XML
		''' serialization.
		''' </summary>
		<XmlIgnore()> _
		Public Property ApprovingAuthorityPositionPartTowYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.ApprovingAuthorityPositionPartTowY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ApprovingAuthorityPositionPartTowY)
				If Not value Then
					SetColumnValue(Columns.ApprovingAuthorityPositionPartTowY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ApprovingAuthorityPositionPartTowY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 7. If the database value is null, the getter returns 0 instead of failing
		''' on Value.
		''' </summary>
		<XmlAttribute("BirthDatePositionX")> _
		Public Property BirthDatePositionX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.BirthDatePositionX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.BirthDatePositionX, value)
			End Set
		End Property

		''' <summary>
		''' Trace: on a fresh record before any assignment, this reports whatever the defaults step
		''' left, and reading BirthDatePositionX as 0 alone does not show which case applies.
		''' </summary>
		<XmlIgnore()> _
		Public Property BirthDatePositionXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.BirthDatePositionX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.BirthDatePositionX)
				If Not value Then
					SetColumnValue(Columns.BirthDatePositionX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.BirthDatePositionX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 8; same null-to-0 rule, independent of the X column.
		''' </summary>
		<XmlAttribute("BirthDatePositionY")> _
		Public Property BirthDatePositionY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.BirthDatePositionY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.BirthDatePositionY, value)
			End Set
		End Property

		''' <summary>
		''' Flag for index 8. Setting False then reading BirthDatePositionY gives 0 with this flag
		''' False; setting True afterwards stores 0 and flips the flag to True.
		''' </summary>
		<XmlIgnore()> _
		Public Property BirthDatePositionYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.BirthDatePositionY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.BirthDatePositionY)
				If Not value Then
					SetColumnValue(Columns.BirthDatePositionY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.BirthDatePositionY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 9. The setter boxes the Integer and hands it to SetColumnValue by column
		''' name.
		''' </summary>
		<XmlAttribute("CertificateNumberPositionX")> _
		Public Property CertificateNumberPositionX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CertificateNumberPositionX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CertificateNumberPositionX, value)
			End Set
		End Property

		''' <summary>
		''' Flag for the CertificateNumber X column; True leaves an existing value such as 40
		''' unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property CertificateNumberPositionXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CertificateNumberPositionX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CertificateNumberPositionX)
				If Not value Then
					SetColumnValue(Columns.CertificateNumberPositionX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CertificateNumberPositionX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 10, the Y of the CertificateNumber pair; null reads as 0.
		''' </summary>
		<XmlAttribute("CertificateNumberPositionY")> _
		Public Property CertificateNumberPositionY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CertificateNumberPositionY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CertificateNumberPositionY, value)
			End Set
		End Property

		''' <summary>
		''' Clearing with False is the way to put a null back; assigning the value property can only
		''' store a number.
		''' </summary>
		<XmlIgnore()> _
		Public Property CertificateNumberPositionYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CertificateNumberPositionY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CertificateNumberPositionY)
				If Not value Then
					SetColumnValue(Columns.CertificateNumberPositionY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CertificateNumberPositionY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 11, first of the Course group; null reads as 0.
		''' </summary>
		<XmlAttribute("CourseLevelPositionX")> _
		Public Property CourseLevelPositionX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CourseLevelPositionX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CourseLevelPositionX, value)
			End Set
		End Property

		''' <summary>
		''' Flag for CourseLevel X. The XmlIgnore on it means the null state of this column is not
		''' carried in XML output.
		''' </summary>
		<XmlIgnore()> _
		Public Property CourseLevelPositionXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CourseLevelPositionX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CourseLevelPositionX)
				If Not value Then
					SetColumnValue(Columns.CourseLevelPositionX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CourseLevelPositionX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 12; reading a null gives 0.
		''' </summary>
		<XmlAttribute("CourseLevelPositionY")> _
		Public Property CourseLevelPositionY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CourseLevelPositionY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CourseLevelPositionY, value)
			End Set
		End Property

		''' <summary>
		''' Flag for CourseLevel Y; True on null stores 0, False stores null.
		''' </summary>
		<XmlIgnore()> _
		Public Property CourseLevelPositionYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CourseLevelPositionY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CourseLevelPositionY)
				If Not value Then
					SetColumnValue(Columns.CourseLevelPositionY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CourseLevelPositionY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 13. Writes go through SetColumnValue, so the change is held on this record
		''' until it is saved through the base class.
		''' </summary>
		<XmlAttribute("CourseNamePositionX")> _
		Public Property CourseNamePositionX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CourseNamePositionX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CourseNamePositionX, value)
			End Set
		End Property

		''' <summary>
		''' Flag for CourseName X, read straight from the nullable column value.
		''' </summary>
		<XmlIgnore()> _
		Public Property CourseNamePositionXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CourseNamePositionX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CourseNamePositionX)
				If Not value Then
					SetColumnValue(Columns.CourseNamePositionX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CourseNamePositionX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 14; a null value is reported as 0.
		''' </summary>
		<XmlAttribute("CourseNamePositionY")> _
		Public Property CourseNamePositionY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CourseNamePositionY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CourseNamePositionY, value)
			End Set
		End Property

		''' <summary>
		''' Flag for CourseName Y; the pre-read value decides whether True has anything to do.
		''' </summary>
		<XmlIgnore()> _
		Public Property CourseNamePositionYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CourseNamePositionY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CourseNamePositionY)
				If Not value Then
					SetColumnValue(Columns.CourseNamePositionY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CourseNamePositionY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 15; null maps to 0.
		''' </summary>
		<XmlAttribute("CourseTypePositionX")> _
		Public Property CourseTypePositionX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CourseTypePositionX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CourseTypePositionX, value)
			End Set
		End Property

		''' <summary>
		''' Flag for CourseType X; only False can produce a null in this column from this class.
		''' </summary>
		<XmlIgnore()> _
		Public Property CourseTypePositionXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CourseTypePositionX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CourseTypePositionX)
				If Not value Then
					SetColumnValue(Columns.CourseTypePositionX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CourseTypePositionX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 16, last of the Course group; null reads as 0.
		''' </summary>
		<XmlAttribute("CourseTypePositionY")> _
		Public Property CourseTypePositionY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CourseTypePositionY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CourseTypePositionY, value)
			End Set
		End Property

		''' <summary>
		''' Flag for CourseType Y; True on null seeds 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property CourseTypePositionYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CourseTypePositionY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CourseTypePositionY)
				If Not value Then
					SetColumnValue(Columns.CourseTypePositionY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CourseTypePositionY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 17. The Day, Mounth and Year positions each have their own nullable pair,
		''' so one date part can be set while another is null.
		''' </summary>
		<XmlAttribute("DateOfConclusionPositionDayX")> _
		Public Property DateOfConclusionPositionDayX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DateOfConclusionPositionDayX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.DateOfConclusionPositionDayX, value)
			End Set
		End Property

		''' <summary>
		''' Flag for the Day X column. Example: with Day X null and Year X 300, this is False while
		''' the Year X flag is True.
		''' </summary>
		<XmlIgnore()> _
		Public Property DateOfConclusionPositionDayXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.DateOfConclusionPositionDayX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DateOfConclusionPositionDayX)
				If Not value Then
					SetColumnValue(Columns.DateOfConclusionPositionDayX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DateOfConclusionPositionDayX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 18; null comes back as 0.
		''' </summary>
		<XmlAttribute("DateOfConclusionPositionDayY")> _
		Public Property DateOfConclusionPositionDayY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DateOfConclusionPositionDayY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.DateOfConclusionPositionDayY, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Day Y; False stores null, True on null stores 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property DateOfConclusionPositionDayYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.DateOfConclusionPositionDayY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DateOfConclusionPositionDayY)
				If Not value Then
					SetColumnValue(Columns.DateOfConclusionPositionDayY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DateOfConclusionPositionDayY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 19, reached by the "Mounth" spelling used in the Columns structure.
		''' </summary>
		<XmlAttribute("DateOfConclusionPositionMounthX")> _
		Public Property DateOfConclusionPositionMounthX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DateOfConclusionPositionMounthX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.DateOfConclusionPositionMounthX, value)
			End Set
		End Property

		''' <summary>
		''' Flag for the Mounth X column; an existing value survives a True assignment.
		''' </summary>
		<XmlIgnore()> _
		Public Property DateOfConclusionPositionMounthXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.DateOfConclusionPositionMounthX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DateOfConclusionPositionMounthX)
				If Not value Then
					SetColumnValue(Columns.DateOfConclusionPositionMounthX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DateOfConclusionPositionMounthX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 20; null reads as 0.
		''' </summary>
		<XmlAttribute("DateOfConclusionPositionMounthY")> _
		Public Property DateOfConclusionPositionMounthY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DateOfConclusionPositionMounthY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.DateOfConclusionPositionMounthY, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Mounth Y, excluded from XML like the other HasValue properties.
		''' </summary>
		<XmlIgnore()> _
		Public Property DateOfConclusionPositionMounthYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.DateOfConclusionPositionMounthY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DateOfConclusionPositionMounthY)
				If Not value Then
					SetColumnValue(Columns.DateOfConclusionPositionMounthY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DateOfConclusionPositionMounthY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 21; the getter returns 0 for a null Year X.
		''' </summary>
		<XmlAttribute("DateOfConclusionPositionYearX")> _
		Public Property DateOfConclusionPositionYearX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DateOfConclusionPositionYearX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.DateOfConclusionPositionYearX, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Year X; True only writes when the column is currently null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DateOfConclusionPositionYearXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.DateOfConclusionPositionYearX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DateOfConclusionPositionYearX)
				If Not value Then
					SetColumnValue(Columns.DateOfConclusionPositionYearX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DateOfConclusionPositionYearX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 22, last of the DateOfConclusion group; null reads as 0.
		''' </summary>
		<XmlAttribute("DateOfConclusionPositionYearY")> _
		Public Property DateOfConclusionPositionYearY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DateOfConclusionPositionYearY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.DateOfConclusionPositionYearY, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Year Y; reading it never changes the column.
		''' </summary>
		<XmlIgnore()> _
		Public Property DateOfConclusionPositionYearYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.DateOfConclusionPositionYearY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DateOfConclusionPositionYearY)
				If Not value Then
					SetColumnValue(Columns.DateOfConclusionPositionYearY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DateOfConclusionPositionYearY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 23, the numeric FinalAverage X. It is separate from the text FinalAverage X
		''' at index 25.
		''' </summary>
		<XmlAttribute("FinalAverageNumericPositionX")> _
		Public Property FinalAverageNumericPositionX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FinalAverageNumericPositionX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FinalAverageNumericPositionX, value)
			End Set
		End Property

		''' <summary>
		''' Flag for FinalAverageNumeric X; False clears it to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property FinalAverageNumericPositionXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FinalAverageNumericPositionX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FinalAverageNumericPositionX)
				If Not value Then
					SetColumnValue(Columns.FinalAverageNumericPositionX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FinalAverageNumericPositionX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 24; null maps to 0.
		''' </summary>
		<XmlAttribute("FinalAverageNumericPositionY")> _
		Public Property FinalAverageNumericPositionY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FinalAverageNumericPositionY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FinalAverageNumericPositionY, value)
			End Set
		End Property

		''' <summary>
		''' Flag for FinalAverageNumeric Y; True on a null column seeds 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property FinalAverageNumericPositionYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FinalAverageNumericPositionY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FinalAverageNumericPositionY)
				If Not value Then
					SetColumnValue(Columns.FinalAverageNumericPositionY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FinalAverageNumericPositionY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 25, the text FinalAverage X; null reads as 0.
		''' </summary>
		<XmlAttribute("FinalAverageTextPositionX")> _
		Public Property FinalAverageTextPositionX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FinalAverageTextPositionX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FinalAverageTextPositionX, value)
			End Set
		End Property

		''' <summary>
		''' Flag for FinalAverageText X; compares the raw nullable value with Nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property FinalAverageTextPositionXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FinalAverageTextPositionX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FinalAverageTextPositionX)
				If Not value Then
					SetColumnValue(Columns.FinalAverageTextPositionX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FinalAverageTextPositionX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 26; reading a null gives 0.
		''' </summary>
		<XmlAttribute("FinalAverageTextPositionY")> _
		Public Property FinalAverageTextPositionY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FinalAverageTextPositionY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FinalAverageTextPositionY, value)
			End Set
		End Property

		''' <summary>
		''' Flag for FinalAverageText Y; an existing coordinate is kept on True.
		''' </summary>
		<XmlIgnore()> _
		Public Property FinalAverageTextPositionYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FinalAverageTextPositionY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FinalAverageTextPositionY)
				If Not value Then
					SetColumnValue(Columns.FinalAverageTextPositionY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FinalAverageTextPositionY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 27, first of the IdentificationDocument group; null reads as 0.
		''' </summary>
		<XmlAttribute("IdentificationDocumentDatePositionX")> _
		Public Property IdentificationDocumentDatePositionX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdentificationDocumentDatePositionX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IdentificationDocumentDatePositionX, value)
			End Set
		End Property

		''' <summary>
		''' Flag for IdentificationDocumentDate X; False stores null.
		''' </summary>
		<XmlIgnore()> _
		Public Property IdentificationDocumentDatePositionXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IdentificationDocumentDatePositionX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdentificationDocumentDatePositionX)
				If Not value Then
					SetColumnValue(Columns.IdentificationDocumentDatePositionX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IdentificationDocumentDatePositionX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 28; null comes back as 0.
		''' </summary>
		<XmlAttribute("IdentificationDocumentDatePositionY")> _
		Public Property IdentificationDocumentDatePositionY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdentificationDocumentDatePositionY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IdentificationDocumentDatePositionY, value)
			End Set
		End Property

		''' <summary>
		''' Flag for IdentificationDocumentDate Y; True on null seeds 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property IdentificationDocumentDatePositionYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IdentificationDocumentDatePositionY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdentificationDocumentDatePositionY)
				If Not value Then
					SetColumnValue(Columns.IdentificationDocumentDatePositionY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IdentificationDocumentDatePositionY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 29; the getter turns a null into 0.
		''' </summary>
		<XmlAttribute("IdentificationDocumentLocalPositionX")> _
		Public Property IdentificationDocumentLocalPositionX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdentificationDocumentLocalPositionX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IdentificationDocumentLocalPositionX, value)
			End Set
		End Property

		''' <summary>
		''' Flag for IdentificationDocumentLocal X; not written to XML.
		''' </summary>
		<XmlIgnore()> _
		Public Property IdentificationDocumentLocalPositionXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IdentificationDocumentLocalPositionX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdentificationDocumentLocalPositionX)
				If Not value Then
					SetColumnValue(Columns.IdentificationDocumentLocalPositionX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IdentificationDocumentLocalPositionX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 30; null maps to 0.
		''' </summary>
		<XmlAttribute("IdentificationDocumentLocalPositionY")> _
		Public Property IdentificationDocumentLocalPositionY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdentificationDocumentLocalPositionY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IdentificationDocumentLocalPositionY, value)
			End Set
		End Property

		''' <summary>
		''' Flag for IdentificationDocumentLocal Y; the current value is read before deciding.
		''' </summary>
		<XmlIgnore()> _
		Public Property IdentificationDocumentLocalPositionYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IdentificationDocumentLocalPositionY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdentificationDocumentLocalPositionY)
				If Not value Then
					SetColumnValue(Columns.IdentificationDocumentLocalPositionY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IdentificationDocumentLocalPositionY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 31; null reads as 0.
		''' </summary>
		<XmlAttribute("IdentificationDocumentNumberPositionX")> _
		Public Property IdentificationDocumentNumberPositionX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdentificationDocumentNumberPositionX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IdentificationDocumentNumberPositionX, value)
			End Set
		End Property

		''' <summary>
		''' Flag for IdentificationDocumentNumber X; only False can put back a null.
		''' </summary>
		<XmlIgnore()> _
		Public Property IdentificationDocumentNumberPositionXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IdentificationDocumentNumberPositionX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdentificationDocumentNumberPositionX)
				If Not value Then
					SetColumnValue(Columns.IdentificationDocumentNumberPositionX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IdentificationDocumentNumberPositionX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 32, last of the IdentificationDocument group; null reads as 0.
		''' </summary>
		<XmlAttribute("IdentificationDocumentNumberPositionY")> _
		Public Property IdentificationDocumentNumberPositionY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdentificationDocumentNumberPositionY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IdentificationDocumentNumberPositionY, value)
			End Set
		End Property

		''' <summary>
		''' Flag for IdentificationDocumentNumber Y; True keeps an existing value.
		''' </summary>
		<XmlIgnore()> _
		Public Property IdentificationDocumentNumberPositionYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IdentificationDocumentNumberPositionY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdentificationDocumentNumberPositionY)
				If Not value Then
					SetColumnValue(Columns.IdentificationDocumentNumberPositionY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IdentificationDocumentNumberPositionY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 33; a stored 0 and a null both read as 0 here.
		''' </summary>
		<XmlAttribute("NamePositionX")> _
		Public Property NamePositionX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NamePositionX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NamePositionX, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Name X; use it before treating a 0 position as real.
		''' </summary>
		<XmlIgnore()> _
		Public Property NamePositionXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NamePositionX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NamePositionX)
				If Not value Then
					SetColumnValue(Columns.NamePositionX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NamePositionX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 34; null maps to 0.
		''' </summary>
		<XmlAttribute("NamePositionY")> _
		Public Property NamePositionY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NamePositionY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NamePositionY, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Name Y; False stores null, True on null stores 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property NamePositionYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NamePositionY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NamePositionY)
				If Not value Then
					SetColumnValue(Columns.NamePositionY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NamePositionY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 35; null reads as 0.
		''' </summary>
		<XmlAttribute("ParishPositionX")> _
		Public Property ParishPositionX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ParishPositionX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.ParishPositionX, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Parish X, skipped during XML serialization.
		''' </summary>
		<XmlIgnore()> _
		Public Property ParishPositionXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.ParishPositionX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ParishPositionX)
				If Not value Then
					SetColumnValue(Columns.ParishPositionX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ParishPositionX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 36; the getter returns 0 on null.
		''' </summary>
		<XmlAttribute("ParishPositionY")> _
		Public Property ParishPositionY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ParishPositionY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.ParishPositionY, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Parish Y; an existing coordinate is left as is on True.
		''' </summary>
		<XmlIgnore()> _
		Public Property ParishPositionYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.ParishPositionY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ParishPositionY)
				If Not value Then
					SetColumnValue(Columns.ParishPositionY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ParishPositionY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 37; null comes back as 0.
		''' </summary>
		<XmlAttribute("SchoolNamePositionX")> _
		Public Property SchoolNamePositionX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SchoolNamePositionX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.SchoolNamePositionX, value)
			End Set
		End Property

		''' <summary>
		''' Flag for SchoolName X; reading it has no side effects.
		''' </summary>
		<XmlIgnore()> _
		Public Property SchoolNamePositionXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.SchoolNamePositionX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SchoolNamePositionX)
				If Not value Then
					SetColumnValue(Columns.SchoolNamePositionX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SchoolNamePositionX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 38; null maps to 0.
		''' </summary>
		<XmlAttribute("SchoolNamePositionY")> _
		Public Property SchoolNamePositionY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SchoolNamePositionY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.SchoolNamePositionY, value)
			End Set
		End Property

		''' <summary>
		''' Flag for SchoolName Y; True on a null column writes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property SchoolNamePositionYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.SchoolNamePositionY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SchoolNamePositionY)
				If Not value Then
					SetColumnValue(Columns.SchoolNamePositionY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SchoolNamePositionY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 39; null reads as 0.
		''' </summary>
		<XmlAttribute("SeriePositionX")> _
		Public Property SeriePositionX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SeriePositionX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.SeriePositionX, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Serie X; False is the only way to store null.
		''' </summary>
		<XmlIgnore()> _
		Public Property SeriePositionXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.SeriePositionX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SeriePositionX)
				If Not value Then
					SetColumnValue(Columns.SeriePositionX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SeriePositionX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 40; the getter returns 0 for null.
		''' </summary>
		<XmlAttribute("SeriePositionY")> _
		Public Property SeriePositionY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SeriePositionY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.SeriePositionY, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Serie Y; decides from the pre-read nullable value.
		''' </summary>
		<XmlIgnore()> _
		Public Property SeriePositionYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.SeriePositionY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SeriePositionY)
				If Not value Then
					SetColumnValue(Columns.SeriePositionY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SeriePositionY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 41; null reads as 0.
		''' </summary>
		<XmlAttribute("SheetPositionX")> _
		Public Property SheetPositionX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SheetPositionX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.SheetPositionX, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Sheet X; not carried in XML.
		''' </summary>
		<XmlIgnore()> _
		Public Property SheetPositionXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.SheetPositionX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SheetPositionX)
				If Not value Then
					SetColumnValue(Columns.SheetPositionX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SheetPositionX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 42; null maps to 0.
		''' </summary>
		<XmlAttribute("SheetPositionY")> _
		Public Property SheetPositionY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SheetPositionY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.SheetPositionY, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Sheet Y; True keeps an existing value, seeds 0 on null.
		''' </summary>
		<XmlIgnore()> _
		Public Property SheetPositionYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.SheetPositionY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SheetPositionY)
				If Not value Then
					SetColumnValue(Columns.SheetPositionY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SheetPositionY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 43; null reads as 0.
		''' </summary>
		<XmlAttribute("TownPositionX")> _
		Public Property TownPositionX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TownPositionX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TownPositionX, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Town X; False clears it to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property TownPositionXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TownPositionX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TownPositionX)
				If Not value Then
					SetColumnValue(Columns.TownPositionX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TownPositionX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Column index 44, the last column of the table; null maps to 0.
		''' </summary>
		<XmlAttribute("TownPositionY")> _
		Public Property TownPositionY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TownPositionY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TownPositionY, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Town Y, the last HasValue property; it follows the same three-way rule as the
		''' others (null plus True gives 0, value plus True is unchanged, False gives null).
		''' </summary>
		<XmlIgnore()> _
		Public Property TownPositionYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TownPositionY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TownPositionY)
				If Not value Then
					SetColumnValue(Columns.TownPositionY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TownPositionY, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed column accessors return column definitions by position, not by name, through
		''' Schema, which builds the schema on first use. Index 0 is the key because it is the first
		''' Add in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ConfiguracaoDiplomaProfijColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Position 1, the column added right after the key.
		''' </summary>
		Public Shared ReadOnly Property AcademicYearPositionXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Position 2.
		''' </summary>
		Public Shared ReadOnly Property AcademicYearPositionYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Position 3, the first ApprovingAuthority column.
		''' </summary>
		Public Shared ReadOnly Property ApprovingAuthorityPositionPartOneXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Position 4.
		''' </summary>
		Public Shared ReadOnly Property ApprovingAuthorityPositionPartOneYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Position 5, the PartTow X column.
		''' </summary>
		Public Shared ReadOnly Property ApprovingAuthorityPositionPartTowXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Position 6.
		''' </summary>
		Public Shared ReadOnly Property ApprovingAuthorityPositionPartTowYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Position 7.
		''' </summary>
		Public Shared ReadOnly Property BirthDatePositionXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Position 8.
		''' </summary>
		Public Shared ReadOnly Property BirthDatePositionYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Position 9.
		''' </summary>
		Public Shared ReadOnly Property CertificateNumberPositionXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Position 10.
		''' </summary>
		Public Shared ReadOnly Property CertificateNumberPositionYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		''' <summary>
		''' Position 11, start of the Course columns.
		''' </summary>
		Public Shared ReadOnly Property CourseLevelPositionXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' Position 12.
		''' </summary>
		Public Shared ReadOnly Property CourseLevelPositionYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		''' <summary>
		''' Position 13.
		''' </summary>
		Public Shared ReadOnly Property CourseNamePositionXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		''' <summary>
		''' Position 14.
		''' </summary>
		Public Shared ReadOnly Property CourseNamePositionYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		''' <summary>
		''' Position 15.
		''' </summary>
		Public Shared ReadOnly Property CourseTypePositionXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		''' <summary>
		''' Position 16.
		''' </summary>
		Public Shared ReadOnly Property CourseTypePositionYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		''' <summary>
		''' Position 17, start of the DateOfConclusion columns.
		''' </summary>
		Public Shared ReadOnly Property DateOfConclusionPositionDayXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		''' <summary>
		''' Position 18.
		''' </summary>
		Public Shared ReadOnly Property DateOfConclusionPositionDayYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		''' <summary>
		''' Position 19, the Mounth X column.
		''' </summary>
		Public Shared ReadOnly Property DateOfConclusionPositionMounthXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		''' <summary>
		''' Position 20.
		''' </summary>
		Public Shared ReadOnly Property DateOfConclusionPositionMounthYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		''' <summary>
		''' Position 21.
		''' </summary>
		Public Shared ReadOnly Property DateOfConclusionPositionYearXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		''' <summary>
		''' Position 22.
		''' </summary>
		Public Shared ReadOnly Property DateOfConclusionPositionYearYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		''' <summary>
		''' Position 23.
		''' </summary>
		Public Shared ReadOnly Property FinalAverageNumericPositionXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		''' <summary>
		''' Position 24.
		''' </summary>
		Public Shared ReadOnly Property FinalAverageNumericPositionYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		''' <summary>
		''' Position 25.
		''' </summary>
		Public Shared ReadOnly Property FinalAverageTextPositionXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		''' <summary>
		''' Position 26.
		''' </summary>
		Public Shared ReadOnly Property FinalAverageTextPositionYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		''' <summary>
		''' Position 27, start of the IdentificationDocument columns.
		''' </summary>
		Public Shared ReadOnly Property IdentificationDocumentDatePositionXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property

		''' <summary>
		''' Position 28.
		''' </summary>
		Public Shared ReadOnly Property IdentificationDocumentDatePositionYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		''' <summary>
		''' Position 29.
		''' </summary>
		Public Shared ReadOnly Property IdentificationDocumentLocalPositionXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property

		''' <summary>
		''' Position 30.
		''' </summary>
		Public Shared ReadOnly Property IdentificationDocumentLocalPositionYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(30)
			End Get
		End Property

		''' <summary>
		''' Position 31.
		''' </summary>
		Public Shared ReadOnly Property IdentificationDocumentNumberPositionXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(31)
			End Get
		End Property

		''' <summary>
		''' Position 32.
		''' </summary>
		Public Shared ReadOnly Property IdentificationDocumentNumberPositionYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(32)
			End Get
		End Property

		''' <summary>
		''' Position 33.
		''' </summary>
		Public Shared ReadOnly Property NamePositionXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(33)
			End Get
		End Property

		''' <summary>
		''' Position 34.
		''' </summary>
		Public Shared ReadOnly Property NamePositionYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(34)
			End Get
		End Property

		''' <summary>
		''' Position 35.
		''' </summary>
		Public Shared ReadOnly Property ParishPositionXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(35)
			End Get
		End Property

		''' <summary>
		''' Position 36.
		''' </summary>
		Public Shared ReadOnly Property ParishPositionYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(36)
			End Get
		End Property

		''' <summary>
		''' Position 37.
		''' </summary>
		Public Shared ReadOnly Property SchoolNamePositionXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(37)
			End Get
		End Property

		''' <summary>
		''' Position 38.
		''' </summary>
		Public Shared ReadOnly Property SchoolNamePositionYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(38)
			End Get
		End Property

		''' <summary>
		''' Position 39.
		''' </summary>
		Public Shared ReadOnly Property SeriePositionXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(39)
			End Get
		End Property

		''' <summary>
		''' Position 40.
		''' </summary>
		Public Shared ReadOnly Property SeriePositionYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(40)
			End Get
		End Property

		''' <summary>
		''' Position 41.
		''' </summary>
		Public Shared ReadOnly Property SheetPositionXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(41)
			End Get
		End Property

		''' <summary>
		''' Position 42.
		''' </summary>
		Public Shared ReadOnly Property SheetPositionYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(42)
			End Get
		End Property

		''' <summary>
		''' Position 43.
		''' </summary>
		Public Shared ReadOnly Property TownPositionXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(43)
			End Get
		End Property

		''' <summary>
		''' Position 44, the highest index. It matches the 45th and final Add call, and adding a
		''' column without updating these positions would leave it without a typed accessor.
		''' </summary>
		Public Shared ReadOnly Property TownPositionYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(44)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column-name strings that the value and HasValue properties pass to
		''' GetColumnValue and SetColumnValue. Each string must equal the ColumnName set in
		''' GetTableSchema, character for character, including the "PK", "Tow" and "Mounth"
		''' spellings.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member, and every other
			''' member here is Shared, so this field exists to make the structure valid.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Upper-case "PK" to match the column name, even though the field itself is spelled
			''' "Pk".
			''' </summary>
			Public Shared Pk_ConfiguracaoDiplomaProfij As String = "PK_ConfiguracaoDiplomaProfij"
			Public Shared AcademicYearPositionX As String = "AcademicYearPositionX"
			Public Shared AcademicYearPositionY As String = "AcademicYearPositionY"
			Public Shared ApprovingAuthorityPositionPartOneX As String = "ApprovingAuthorityPositionPartOneX"
			Public Shared ApprovingAuthorityPositionPartOneY As String = "ApprovingAuthorityPositionPartOneY"
			''' <summary>
			''' The "Tow" spelling is the stored column name; the PartTow properties and schema
			''' entry use the same text.
			''' </summary>
			Public Shared ApprovingAuthorityPositionPartTowX As String = "ApprovingAuthorityPositionPartTowX"
			Public Shared ApprovingAuthorityPositionPartTowY As String = "ApprovingAuthorityPositionPartTowY"
			Public Shared BirthDatePositionX As String = "BirthDatePositionX"
			Public Shared BirthDatePositionY As String = "BirthDatePositionY"
			Public Shared CertificateNumberPositionX As String = "CertificateNumberPositionX"
			Public Shared CertificateNumberPositionY As String = "CertificateNumberPositionY"
			Public Shared CourseLevelPositionX As String = "CourseLevelPositionX"
			Public Shared CourseLevelPositionY As String = "CourseLevelPositionY"
			Public Shared CourseNamePositionX As String = "CourseNamePositionX"
			Public Shared CourseNamePositionY As String = "CourseNamePositionY"
			Public Shared CourseTypePositionX As String = "CourseTypePositionX"
			Public Shared CourseTypePositionY As String = "CourseTypePositionY"
			Public Shared DateOfConclusionPositionDayX As String = "DateOfConclusionPositionDayX"
			Public Shared DateOfConclusionPositionDayY As String = "DateOfConclusionPositionDayY"
			''' <summary>
			''' The "Mounth" spelling is the stored column name, matching the schema entry at index
			''' 19.
			''' </summary>
			Public Shared DateOfConclusionPositionMounthX As String = "DateOfConclusionPositionMounthX"
			Public Shared DateOfConclusionPositionMounthY As String = "DateOfConclusionPositionMounthY"
			Public Shared DateOfConclusionPositionYearX As String = "DateOfConclusionPositionYearX"
			Public Shared DateOfConclusionPositionYearY As String = "DateOfConclusionPositionYearY"
			Public Shared FinalAverageNumericPositionX As String = "FinalAverageNumericPositionX"
			Public Shared FinalAverageNumericPositionY As String = "FinalAverageNumericPositionY"
			Public Shared FinalAverageTextPositionX As String = "FinalAverageTextPositionX"
			Public Shared FinalAverageTextPositionY As String = "FinalAverageTextPositionY"
			Public Shared IdentificationDocumentDatePositionX As String = "IdentificationDocumentDatePositionX"
			Public Shared IdentificationDocumentDatePositionY As String = "IdentificationDocumentDatePositionY"
			Public Shared IdentificationDocumentLocalPositionX As String = "IdentificationDocumentLocalPositionX"
			Public Shared IdentificationDocumentLocalPositionY As String = "IdentificationDocumentLocalPositionY"
			Public Shared IdentificationDocumentNumberPositionX As String = "IdentificationDocumentNumberPositionX"
			Public Shared IdentificationDocumentNumberPositionY As String = "IdentificationDocumentNumberPositionY"
			Public Shared NamePositionX As String = "NamePositionX"
			Public Shared NamePositionY As String = "NamePositionY"
			Public Shared ParishPositionX As String = "ParishPositionX"
			Public Shared ParishPositionY As String = "ParishPositionY"
			Public Shared SchoolNamePositionX As String = "SchoolNamePositionX"
			Public Shared SchoolNamePositionY As String = "SchoolNamePositionY"
			Public Shared SeriePositionX As String = "SeriePositionX"
			Public Shared SeriePositionY As String = "SeriePositionY"
			Public Shared SheetPositionX As String = "SheetPositionX"
			Public Shared SheetPositionY As String = "SheetPositionY"
			Public Shared TownPositionX As String = "TownPositionX"
			''' <summary>
			''' Last name in the list, matching the column at index 44.
			''' </summary>
			Public Shared TownPositionY As String = "TownPositionY"
		End Structure
#End Region
	End Class
End Namespace
