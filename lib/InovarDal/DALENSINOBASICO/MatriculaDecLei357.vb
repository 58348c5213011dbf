Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MatriculaDecLei357 table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatriculaDecLei357
		Inherits ActiveRecord(Of MatriculaDecLei357)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The schema must be built before anything else, because SetDefaults and every property
		''' read or write look columns up in it. MarkNew comes last so that a later save inserts a
		''' new row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. When
		''' useDatabaseDefaults is True, ForceDefaults is applied instead. When it is False, the
		''' columns are left unset, so the nullable properties read back their placeholders (0,
		''' False or 1 January 1900).
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Every constructor except the Boolean one goes through this wrapper, so they all apply
		''' the same defaults before marking or loading.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value. MarkNew is not called, so this record
		''' does not take the new-record path that the parameterless constructor sets up.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column against a value. columnName should be one of the strings in
		''' the Columns structure, such as Columns.Fk_Aluno ("FK_Aluno"), and not the property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property funnel through here; GetTableSchema's guard
		''' makes repeated calls do nothing after the first.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' The schema is built lazily here, so shared members such as CreateQuery and the
				' typed column accessors work before any instance has been constructed.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' This guard keeps the table definition built and registered once per class; without
			' it, every construction would rebuild the column list and register it with the
			' provider again.
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named SubSonicProviderEnsinoBasico. The
				' registration at the end of this method uses the same provider name and table
				' name, so a rename must change both places.
				Dim schema As New TableSchema.Table("M_MatriculaDecLei357", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_MatriculaDecLei357 As New TableSchema.TableColumn(schema)
				colvarPk_MatriculaDecLei357.ColumnName = "PK_MatriculaDecLei357"
				colvarPk_MatriculaDecLei357.DataType = DbType.Int32
				colvarPk_MatriculaDecLei357.MaxLength = 0
				' The key is an identity column, so the database supplies its value when a new row
				' is inserted.
				colvarPk_MatriculaDecLei357.AutoIncrement = True
				colvarPk_MatriculaDecLei357.IsNullable = False
				colvarPk_MatriculaDecLei357.IsPrimaryKey = True
				colvarPk_MatriculaDecLei357.IsForeignKey = False
				colvarPk_MatriculaDecLei357.IsReadOnly = False
				' Columns are added in a fixed order that the typed column accessors depend on:
				' this column is index 0 and FK_Modalidade is index 8. Inserting or reordering a
				' column here shifts every index below it.
				schema.Columns.Add(colvarPk_MatriculaDecLei357)

				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				' This and every later column is nullable, which is why each of their properties
				' is paired with a HasValue flag.
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				Dim colvarAprovado As New TableSchema.TableColumn(schema)
				colvarAprovado.ColumnName = "Aprovado"
				colvarAprovado.DataType = DbType.Boolean
				colvarAprovado.MaxLength = 0
				colvarAprovado.AutoIncrement = False
				colvarAprovado.IsNullable = True
				colvarAprovado.IsPrimaryKey = False
				colvarAprovado.IsForeignKey = False
				colvarAprovado.IsReadOnly = False
				schema.Columns.Add(colvarAprovado)

				Dim colvarCodigoEscola As New TableSchema.TableColumn(schema)
				colvarCodigoEscola.ColumnName = "CodigoEscola"
				colvarCodigoEscola.DataType = DbType.String
				colvarCodigoEscola.MaxLength = 0
				colvarCodigoEscola.AutoIncrement = False
				colvarCodigoEscola.IsNullable = True
				colvarCodigoEscola.IsPrimaryKey = False
				colvarCodigoEscola.IsForeignKey = False
				colvarCodigoEscola.IsReadOnly = False
				schema.Columns.Add(colvarCodigoEscola)

				Dim colvarDataFinalCurso As New TableSchema.TableColumn(schema)
				colvarDataFinalCurso.ColumnName = "DataFinalCurso"
				colvarDataFinalCurso.DataType = DbType.DateTime
				colvarDataFinalCurso.MaxLength = 0
				colvarDataFinalCurso.AutoIncrement = False
				colvarDataFinalCurso.IsNullable = True
				colvarDataFinalCurso.IsPrimaryKey = False
				colvarDataFinalCurso.IsForeignKey = False
				colvarDataFinalCurso.IsReadOnly = False
				schema.Columns.Add(colvarDataFinalCurso)

				Dim colvarDataMatricula As New TableSchema.TableColumn(schema)
				colvarDataMatricula.ColumnName = "DataMatricula"
				colvarDataMatricula.DataType = DbType.DateTime
				colvarDataMatricula.MaxLength = 0
				colvarDataMatricula.AutoIncrement = False
				colvarDataMatricula.IsNullable = True
				colvarDataMatricula.IsPrimaryKey = False
				colvarDataMatricula.IsForeignKey = False
				colvarDataMatricula.IsReadOnly = False
				schema.Columns.Add(colvarDataMatricula)

				Dim colvarExportarMISI As New TableSchema.TableColumn(schema)
				colvarExportarMISI.ColumnName = "ExportarMISI"
				colvarExportarMISI.DataType = DbType.Boolean
				colvarExportarMISI.MaxLength = 0
				colvarExportarMISI.AutoIncrement = False
				colvarExportarMISI.IsNullable = True
				colvarExportarMISI.IsPrimaryKey = False
				colvarExportarMISI.IsForeignKey = False
				colvarExportarMISI.IsReadOnly = False
				schema.Columns.Add(colvarExportarMISI)

				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = False
				colvarFk_Aluno.IsReadOnly = False
				schema.Columns.Add(colvarFk_Aluno)

				Dim colvarFk_Modalidade As New TableSchema.TableColumn(schema)
				colvarFk_Modalidade.ColumnName = "FK_Modalidade"
				colvarFk_Modalidade.DataType = DbType.Int32
				colvarFk_Modalidade.MaxLength = 0
				colvarFk_Modalidade.AutoIncrement = False
				colvarFk_Modalidade.IsNullable = True
				colvarFk_Modalidade.IsPrimaryKey = False
				colvarFk_Modalidade.IsForeignKey = False
				colvarFk_Modalidade.IsReadOnly = False
				schema.Columns.Add(colvarFk_Modalidade)

				' BaseSchema is set only after all nine columns are added. The same table object
				' is then registered with the provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_MatriculaDecLei357", schema)
			End If
		End Sub

		''' <summary>
		''' This reads Schema rather than BaseSchema, so it triggers the lazy build if no record has
		''' been created yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MatriculaDecLei357")> _
		Public Property Pk_MatriculaDecLei357() As Integer
			Get
				' The key is read as a plain Integer with no null substitution, unlike the
				' nullable columns below.
				Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaDecLei357)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatriculaDecLei357, value)
			End Set
		End Property

		''' <summary>
		''' A null AnoLectivo reads as 0, so a stored 0 and a missing value look the same here;
		''' AnoLectivoHasValue tells them apart. XML serialization goes through this getter and
		''' skips the HasValue flag, so a null serializes as 0.
		''' </summary>
		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				' Checks the raw nullable column, not the 0 placeholder the main getter
				' substitutes.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				' Setting the flag False clears the column to null. Setting it True writes 0 only
				' when the column is currently null and otherwise leaves the value alone: an
				' AnoLectivo of 2010 stays 2010.
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Aprovado")> _
		Public Property Aprovado() As Boolean
			Get
				' A null reads as False, the same as a stored False; AprovadoHasValue
				' distinguishes the two.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Aprovado)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Aprovado, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AprovadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Aprovado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Aprovado)
				If Not value Then
					SetColumnValue(Columns.Aprovado, Nothing)
				ElseIf columnValue Is Nothing Then
					' Switching the flag on from null stores False, so the main getter reads False
					' either way; only the flag changes.
					SetColumnValue(Columns.Aprovado, False)
				End If
			End Set
		End Property

		<XmlAttribute("CodigoEscola")> _
		Public Property CodigoEscola() As String
			Get
				' Strings pass through unchanged: a null column reads as Nothing rather than a
				' placeholder, which is why this column has no HasValue companion.
				Return GetColumnValue(Of String)(Columns.CodigoEscola)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoEscola, value)
			End Set
		End Property

		<XmlAttribute("DataFinalCurso")> _
		Public Property DataFinalCurso() As DateTime
			Get
				' A null date reads as 1 January 1900. The HasValue setter writes that same date
				' when switching on, so after AnoLectivo-style toggling the sentinel and a real
				' stored value cannot be told apart by date alone.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFinalCurso)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataFinalCurso, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataFinalCursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFinalCurso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFinalCurso)
				If Not value Then
					SetColumnValue(Columns.DataFinalCurso, Nothing)
				ElseIf columnValue Is Nothing Then
					' Fills the 1900-01-01 sentinel only when the column is null; an existing date
					' is kept.
					SetColumnValue(Columns.DataFinalCurso, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataMatricula")> _
		Public Property DataMatricula() As DateTime
			Get
				' Same null handling as DataFinalCurso: a missing enrolment date reads as 1
				' January 1900.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataMatricula)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataMatricula, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataMatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataMatricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataMatricula)
				If Not value Then
					SetColumnValue(Columns.DataMatricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataMatricula, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("ExportarMISI")> _
		Public Property ExportarMISI() As Boolean
			Get
				' As with Aprovado, a null reads as False; ExportarMISIHasValue exposes whether a
				' value is actually stored.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarMISI)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ExportarMISI, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ExportarMISIHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarMISI) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarMISI)
				If Not value Then
					SetColumnValue(Columns.ExportarMISI, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ExportarMISI, False)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' A null FK_Aluno reads as 0; check Fk_AlunoHasValue before treating 0 as a real
				' reference.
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

		<XmlAttribute("Fk_Modalidade")> _
		Public Property Fk_Modalidade() As Integer
			Get
				' A null FK_Modalidade reads as 0, with the same ambiguity as Fk_Aluno.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modalidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Modalidade, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ModalidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modalidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modalidade)
				If Not value Then
					SetColumnValue(Columns.Fk_Modalidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Modalidade, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_MatriculaDecLei357Column() As TableSchema.TableColumn
			Get
				' The typed accessors index Schema.Columns by position, relying on the Add order
				' in GetTableSchema. Going through Schema also builds the schema on first use.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AprovadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoEscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DataFinalCursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DataMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property ExportarMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ModalidadeColumn() As TableSchema.TableColumn
			Get
				' Index 8 is the last column added; it exists only while the column count added in
				' GetTableSchema stays at nine.
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These database column names are the keys that every property passes to GetColumnValue
		''' and SetColumnValue. The strings keep the table's "PK_"/"FK_" casing, while the property
		''' names use "Pk_"/"Fk_".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member. This field
			''' satisfies that rule, since all the names are Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_MatriculaDecLei357 As String = "PK_MatriculaDecLei357"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Aprovado As String = "Aprovado"
			Public Shared CodigoEscola As String = "CodigoEscola"
			Public Shared DataFinalCurso As String = "DataFinalCurso"
			Public Shared DataMatricula As String = "DataMatricula"
			Public Shared ExportarMISI As String = "ExportarMISI"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Modalidade As String = "FK_Modalidade"
		End Structure
#End Region
	End Class
End Namespace
