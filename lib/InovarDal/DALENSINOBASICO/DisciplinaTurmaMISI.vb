Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_DisciplinaTurmaMISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DisciplinaTurmaMISI
		Inherits ActiveRecord(Of DisciplinaTurmaMISI)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Makes a new, unsaved D_DisciplinaTurmaMISI record: the schema is built first,
		''' SetDefaults applies the defaults, and MarkNew marks the record for insertion.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is True, ForceDefaults supplies the database defaults.
		''' SetDefaults is never called on this path, so the two default routes are never combined.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' keyID is matched against PK_DisciplinaTurmaMISI, the single primary-key column declared
		''' below, and the matching row is loaded instead of marking the record new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' LoadByParam filters on one column. Names from the Columns structure, such as
		''' Columns.Fk_Turma, match the schema exactly.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point that the constructors use to make sure the table schema exists before
		''' any column is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily initialises the schema, so shared members can run before any instance exists.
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
		''' Appends twelve columns, built once and then reused from BaseSchema. The typed column
		''' properties rely on this exact order, with indexes 0 to 11.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_DisciplinaTurmaMISI", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' This is the only auto-increment, non-nullable column. All eleven others are
				' nullable, so value-typed ones get HasValue companions and string ones may hold
				' Nothing.
				Dim colvarPk_DisciplinaTurmaMISI As New TableSchema.TableColumn(schema)
				colvarPk_DisciplinaTurmaMISI.ColumnName = "PK_DisciplinaTurmaMISI"
				colvarPk_DisciplinaTurmaMISI.DataType = DbType.Int32
				colvarPk_DisciplinaTurmaMISI.MaxLength = 0
				colvarPk_DisciplinaTurmaMISI.AutoIncrement = True
				colvarPk_DisciplinaTurmaMISI.IsNullable = False
				colvarPk_DisciplinaTurmaMISI.IsPrimaryKey = True
				colvarPk_DisciplinaTurmaMISI.IsForeignKey = False
				colvarPk_DisciplinaTurmaMISI.IsReadOnly = False
				schema.Columns.Add(colvarPk_DisciplinaTurmaMISI)

				Dim colvarAppItem As New TableSchema.TableColumn(schema)
				colvarAppItem.ColumnName = "AppItem"
				colvarAppItem.DataType = DbType.Int32
				colvarAppItem.MaxLength = 0
				colvarAppItem.AutoIncrement = False
				colvarAppItem.IsNullable = True
				colvarAppItem.IsPrimaryKey = False
				colvarAppItem.IsForeignKey = False
				colvarAppItem.IsReadOnly = False
				schema.Columns.Add(colvarAppItem)

				Dim colvarCodigoMISI As New TableSchema.TableColumn(schema)
				colvarCodigoMISI.ColumnName = "CodigoMISI"
				colvarCodigoMISI.DataType = DbType.Int32
				colvarCodigoMISI.MaxLength = 0
				colvarCodigoMISI.AutoIncrement = False
				colvarCodigoMISI.IsNullable = True
				colvarCodigoMISI.IsPrimaryKey = False
				colvarCodigoMISI.IsForeignKey = False
				colvarCodigoMISI.IsReadOnly = False
				schema.Columns.Add(colvarCodigoMISI)

				' ExportarParaMISI and PodeMexerCodMISI are the table's two nullable Boolean
				' columns. Both read as False when null.
				Dim colvarExportarParaMISI As New TableSchema.TableColumn(schema)
				colvarExportarParaMISI.ColumnName = "ExportarParaMISI"
				colvarExportarParaMISI.DataType = DbType.Boolean
				colvarExportarParaMISI.MaxLength = 0
				colvarExportarParaMISI.AutoIncrement = False
				colvarExportarParaMISI.IsNullable = True
				colvarExportarParaMISI.IsPrimaryKey = False
				colvarExportarParaMISI.IsForeignKey = False
				colvarExportarParaMISI.IsReadOnly = False
				schema.Columns.Add(colvarExportarParaMISI)

				Dim colvarFk_MatrizCurricular As New TableSchema.TableColumn(schema)
				colvarFk_MatrizCurricular.ColumnName = "FK_MatrizCurricular"
				colvarFk_MatrizCurricular.DataType = DbType.Int32
				colvarFk_MatrizCurricular.MaxLength = 0
				colvarFk_MatrizCurricular.AutoIncrement = False
				colvarFk_MatrizCurricular.IsNullable = True
				colvarFk_MatrizCurricular.IsPrimaryKey = False
				colvarFk_MatrizCurricular.IsForeignKey = False
				colvarFk_MatrizCurricular.IsReadOnly = False
				schema.Columns.Add(colvarFk_MatrizCurricular)

				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = False
				colvarFk_Turma.IsReadOnly = False
				schema.Columns.Add(colvarFk_Turma)

				' ModifiedBy and ModifiedOn are ordinary nullable columns. Nothing in this class
				' fills them on its own, so they hold whatever callers assign through the
				' properties.
				Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 0
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				schema.Columns.Add(colvarModifiedBy)

				' ModifiedOn is the only DateTime column, and its property substitutes a fixed
				' DateTime for null rather than 0 or False.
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

				Dim colvarParametroDisciplinaMISI As New TableSchema.TableColumn(schema)
				colvarParametroDisciplinaMISI.ColumnName = "ParametroDisciplinaMISI"
				colvarParametroDisciplinaMISI.DataType = DbType.String
				colvarParametroDisciplinaMISI.MaxLength = 0
				colvarParametroDisciplinaMISI.AutoIncrement = False
				colvarParametroDisciplinaMISI.IsNullable = True
				colvarParametroDisciplinaMISI.IsPrimaryKey = False
				colvarParametroDisciplinaMISI.IsForeignKey = False
				colvarParametroDisciplinaMISI.IsReadOnly = False
				schema.Columns.Add(colvarParametroDisciplinaMISI)

				Dim colvarPodeMexerCodMISI As New TableSchema.TableColumn(schema)
				colvarPodeMexerCodMISI.ColumnName = "PodeMexerCodMISI"
				colvarPodeMexerCodMISI.DataType = DbType.Boolean
				colvarPodeMexerCodMISI.MaxLength = 0
				colvarPodeMexerCodMISI.AutoIncrement = False
				colvarPodeMexerCodMISI.IsNullable = True
				colvarPodeMexerCodMISI.IsPrimaryKey = False
				colvarPodeMexerCodMISI.IsForeignKey = False
				colvarPodeMexerCodMISI.IsReadOnly = False
				schema.Columns.Add(colvarPodeMexerCodMISI)

				Dim colvarIgefe As New TableSchema.TableColumn(schema)
				colvarIgefe.ColumnName = "Igefe"
				colvarIgefe.DataType = DbType.String
				colvarIgefe.MaxLength = 0
				colvarIgefe.AutoIncrement = False
				colvarIgefe.IsNullable = True
				colvarIgefe.IsPrimaryKey = False
				colvarIgefe.IsForeignKey = False
				colvarIgefe.IsReadOnly = False
				schema.Columns.Add(colvarIgefe)

				' FK_Nivel is appended last, after Igefe, so its typed column sits at index 11.
				Dim colvarFk_Nivel As New TableSchema.TableColumn(schema)
				colvarFk_Nivel.ColumnName = "FK_Nivel"
				colvarFk_Nivel.DataType = DbType.Int32
				colvarFk_Nivel.MaxLength = 0
				colvarFk_Nivel.AutoIncrement = False
				colvarFk_Nivel.IsNullable = True
				colvarFk_Nivel.IsPrimaryKey = False
				colvarFk_Nivel.IsForeignKey = False
				colvarFk_Nivel.IsReadOnly = False
				schema.Columns.Add(colvarFk_Nivel)

				' Stores the definition in BaseSchema and registers it with the
				' SubSonicProviderEnsinoBasico provider as D_DisciplinaTurmaMISI.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_DisciplinaTurmaMISI", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a Query over this table, creating the schema first through the Schema property if
		''' needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_DisciplinaTurmaMISI")> _
		Public Property Pk_DisciplinaTurmaMISI() As Integer
			Get
				' The key is read as a plain Integer, because its column is declared non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_DisciplinaTurmaMISI)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DisciplinaTurmaMISI, value)
			End Set
		End Property

		<XmlAttribute("AppItem")> _
		Public Property AppItem() As Integer
			Get
				' A null AppItem reads as 0. AppItemHasValue is the only way to tell a null from a
				' stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AppItem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AppItem, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AppItemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AppItem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null. True stores 0 only when the column is null, so an existing
				' AppItem such as 3 is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AppItem)
				If Not value Then
					SetColumnValue(Columns.AppItem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AppItem, 0)
				End If
			End Set
		End Property

		<XmlAttribute("CodigoMISI")> _
		Public Property CodigoMISI() As Integer
			Get
				' CodigoMISI uses the same null-to-0 mapping. Check CodigoMISIHasValue before
				' treating 0 as a real code.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoMISI)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CodigoMISI, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CodigoMISIHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoMISI) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Turning the flag on only replaces null with 0, and turning it off always clears
				' the column to null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoMISI)
				If Not value Then
					SetColumnValue(Columns.CodigoMISI, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CodigoMISI, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ExportarParaMISI")> _
		Public Property ExportarParaMISI() As Boolean
			Get
				' A null ExportarParaMISI reads as False, the same result as an explicit False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarParaMISI)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ExportarParaMISI, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ExportarParaMISIHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarParaMISI) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column. True writes False only when the column is null, so a
				' stored True survives.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarParaMISI)
				If Not value Then
					SetColumnValue(Columns.ExportarParaMISI, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ExportarParaMISI, False)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_MatrizCurricular")> _
		Public Property Fk_MatrizCurricular() As Integer
			Get
				' Fk_MatrizCurricular returns 0 when null. Pair it with
				' Fk_MatrizCurricularHasValue to detect the missing case.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatrizCurricular, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatrizCurricularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' For example, with a stored 5, setting the flag to True leaves 5, while setting
				' it to False makes the column null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If Not value Then
					SetColumnValue(Columns.Fk_MatrizCurricular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatrizCurricular, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' A missing FK_Turma reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Turma, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Follows the same rule as the other HasValue setters: only a null column is
				' filled with 0, and False always nulls it.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				' This is a nullable string with no default substitution, so Nothing means the
				' column is null.
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				' Null maps to the fixed DateTime built here, which is the same value
				' ModifiedOnHasValue writes, so check ModifiedOnHasValue before trusting the date.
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

		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True fills a null column with the same fixed DateTime the getter returns. An
				' existing timestamp is left untouched, and False clears it.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("ParametroDisciplinaMISI")> _
		Public Property ParametroDisciplinaMISI() As String
			Get
				' Passes the stored string straight through, and Nothing stands for null.
				Return GetColumnValue(Of String)(Columns.ParametroDisciplinaMISI)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ParametroDisciplinaMISI, value)
			End Set
		End Property

		<XmlAttribute("PodeMexerCodMISI")> _
		Public Property PodeMexerCodMISI() As Boolean
			Get
				' A null PodeMexerCodMISI reads as False, so a missing value looks the same as a
				' stored False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeMexerCodMISI)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PodeMexerCodMISI, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property PodeMexerCodMISIHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeMexerCodMISI) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes False only if nothing is stored, preserving an
				' existing True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeMexerCodMISI)
				If Not value Then
					SetColumnValue(Columns.PodeMexerCodMISI, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PodeMexerCodMISI, False)
				End If
			End Set
		End Property

		<XmlAttribute("Igefe")> _
		Public Property Igefe() As String
			Get
				' Igefe is a nullable string, so it has no HasValue companion.
				Return GetColumnValue(Of String)(Columns.Igefe)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Igefe, value)
			End Set
		End Property

		<XmlAttribute("Fk_Nivel")> _
		Public Property Fk_Nivel() As Integer
			Get
				' FK_Nivel reads as 0 when null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Nivel)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Nivel, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_NivelHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Nivel) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' For example, if FK_Nivel is null, setting the flag to True stores 0, and setting
				' it again to True leaves that 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Nivel)
				If Not value Then
					SetColumnValue(Columns.Fk_Nivel, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Nivel, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_DisciplinaTurmaMISIColumn() As TableSchema.TableColumn
			Get
				' These positional lookups depend on the Columns.Add order in GetTableSchema.
				' Reordering or inserting a column there shifts indexes 0 to 11.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AppItemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ExportarParaMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatrizCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property ParametroDisciplinaMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property PodeMexerCodMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property IgefeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelColumn() As TableSchema.TableColumn
			Get
				' Index 11 is the last column, FK_Nivel.
				Return Schema.Columns(11)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x satisfies the Visual Basic rule that a Structure must declare an instance field. The
		''' shared strings are the column names used by every property getter and setter above.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_DisciplinaTurmaMISI As String = "PK_DisciplinaTurmaMISI"
			Public Shared AppItem As String = "AppItem"
			Public Shared CodigoMISI As String = "CodigoMISI"
			Public Shared ExportarParaMISI As String = "ExportarParaMISI"
			Public Shared Fk_MatrizCurricular As String = "FK_MatrizCurricular"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared ParametroDisciplinaMISI As String = "ParametroDisciplinaMISI"
			Public Shared PodeMexerCodMISI As String = "PodeMexerCodMISI"
			Public Shared Igefe As String = "Igefe"
			Public Shared Fk_Nivel As String = "FK_Nivel"
		End Structure
#End Region
	End Class
End Namespace
