Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_ResultadosDatas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ResultadosData
		Inherits ActiveRecord(Of ResultadosData)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a record to be inserted. The schema is ensured first, SetDefaults supplies
		''' starting values, and MarkNew makes the next save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Does not call SetDefaults. With True, ForceDefaults fills the columns instead; with
		''' False, every column starts unset before MarkNew.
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
		''' Loads the row whose PK_ResultadosDatas equals keyID. SetSQLProps precedes the load
		''' because the load reads the schema.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column to a value, for instance Columns.Fk_Aluno with a student
		''' key. Taking the name from the Columns structure keeps it aligned with the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily, so static members such as CreateQuery and the five typed
		''' column properties work before any instance exists.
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
		''' IsSchemaInitialized keeps the table from being rebuilt or registered again. The five
		''' Columns.Add calls run in a fixed order that becomes indexes 0 to 4 for the typed column
		''' properties, so reordering or inserting a column here shifts those indexes.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_ResultadosDatas", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ResultadosDatas As New TableSchema.TableColumn(schema)
				colvarPk_ResultadosDatas.ColumnName = "PK_ResultadosDatas"
				colvarPk_ResultadosDatas.DataType = DbType.Int32
				colvarPk_ResultadosDatas.MaxLength = 0
				colvarPk_ResultadosDatas.AutoIncrement = True
				colvarPk_ResultadosDatas.IsNullable = False
				colvarPk_ResultadosDatas.IsPrimaryKey = True
				colvarPk_ResultadosDatas.IsForeignKey = False
				colvarPk_ResultadosDatas.IsReadOnly = False
				schema.Columns.Add(colvarPk_ResultadosDatas)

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

				Dim colvarFk_ResultadosEsperados As New TableSchema.TableColumn(schema)
				colvarFk_ResultadosEsperados.ColumnName = "FK_ResultadosEsperados"
				colvarFk_ResultadosEsperados.DataType = DbType.Int32
				colvarFk_ResultadosEsperados.MaxLength = 0
				colvarFk_ResultadosEsperados.AutoIncrement = False
				colvarFk_ResultadosEsperados.IsNullable = True
				colvarFk_ResultadosEsperados.IsPrimaryKey = False
				colvarFk_ResultadosEsperados.IsForeignKey = False
				colvarFk_ResultadosEsperados.IsReadOnly = False
				schema.Columns.Add(colvarFk_ResultadosEsperados)

				Dim colvarData As New TableSchema.TableColumn(schema)
				colvarData.ColumnName = "Data"
				colvarData.DataType = DbType.DateTime
				colvarData.MaxLength = 0
				colvarData.AutoIncrement = False
				colvarData.IsNullable = True
				colvarData.IsPrimaryKey = False
				colvarData.IsForeignKey = False
				colvarData.IsReadOnly = False
				schema.Columns.Add(colvarData)

				' The schema is stored as BaseSchema and registered with the provider it was built
				' against, under the identical table name. Both names must change together.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_ResultadosDatas", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ResultadosDatas")> _
		Public Property Pk_ResultadosDatas() As Integer
			Get
				' The key uses a plain Integer read with no NULL handling, since the schema marks
				' it non-nullable and auto-increment. A new, unsaved record therefore has no
				' database-assigned value yet.
				Return GetColumnValue(Of Integer)(Columns.Pk_ResultadosDatas)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ResultadosDatas, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' A NULL AnoLectivo is returned as 0, so 0 and a missing year look the same here.
				' Use AnoLectivoHasValue to separate them.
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
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True on a NULL column writes 0. True on a column holding, for
				' example, 2015 leaves 2015 in place.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' A NULL FK_Aluno reads as 0. Fk_AlunoHasValue tells whether a value is actually
				' stored.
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
				' False clears to NULL. True fills a NULL with 0 and never replaces an existing
				' key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ResultadosEsperados")> _
		Public Property Fk_ResultadosEsperados() As Integer
			Get
				' NULL maps to 0, as with the other integer columns.
				' Fk_ResultadosEsperadosHasValue shows whether the 0 is real.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ResultadosEsperados)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ResultadosEsperados, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ResultadosEsperadosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ResultadosEsperados) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL. True stores 0 only when the column is NULL, so an existing
				' value survives.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ResultadosEsperados)
				If Not value Then
					SetColumnValue(Columns.Fk_ResultadosEsperados, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ResultadosEsperados, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				' A NULL Data reads as 1 January 1900 rather than DateTime.MinValue. Code that
				' compares dates should check DataHasValue first instead of testing for that date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False sets NULL. True on a NULL column sets 1 January 1900, the same date the
				' getter returns for NULL, so getter and setter agree. True on an existing date
				' keeps that date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes mirror the Add order in GetTableSchema: 0 is the key, 1 is AnoLectivo, 2 is
		''' FK_Aluno, 3 is FK_ResultadosEsperados and 4 is Data.
		''' </summary>
		Public Shared ReadOnly Property Pk_ResultadosDatasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ResultadosEsperadosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires at least one instance member in a Structure, which this field
			''' supplies. The shared strings are the column names passed to GetColumnValue and
			''' SetColumnValue, and must match the names given in GetTableSchema.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ResultadosDatas As String = "PK_ResultadosDatas"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_ResultadosEsperados As String = "FK_ResultadosEsperados"
			Public Shared Data As String = "Data"
		End Structure
#End Region
	End Class
End Namespace
