Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Habilitacoes1Ciclo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Habilitacoes1Ciclo
		Inherits ActiveRecord(Of Habilitacoes1Ciclo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Follows the same sequence for a blank record: build the schema, apply defaults, then
		''' MarkNew, so a save inserts a D_Habilitacoes1Ciclo row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' ForceDefaults runs only when useDatabaseDefaults is True. Otherwise the record is marked
		''' new with no defaults step.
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
		''' Loads the row whose PK_Habilitacoes1Ciclo equals keyID, after defaults have been
		''' applied.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should come from the Columns structure, for example Columns.Fk_Aluno, so it
		''' matches the schema names.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor goes through here. The build inside GetTableSchema is skipped once the
		''' schema is initialised.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema when BaseSchema is still Nothing, so shared callers need no instance.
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
		''' Seven columns, in the order the typed column properties index them: the key, then the
		''' four AnoLect columns, then the two foreign keys.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_Habilitacoes1Ciclo", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Habilitacoes1Ciclo As New TableSchema.TableColumn(schema)
				colvarPk_Habilitacoes1Ciclo.ColumnName = "PK_Habilitacoes1Ciclo"
				colvarPk_Habilitacoes1Ciclo.DataType = DbType.Int32
				colvarPk_Habilitacoes1Ciclo.MaxLength = 0
				colvarPk_Habilitacoes1Ciclo.AutoIncrement = True
				colvarPk_Habilitacoes1Ciclo.IsNullable = False
				colvarPk_Habilitacoes1Ciclo.IsPrimaryKey = True
				colvarPk_Habilitacoes1Ciclo.IsForeignKey = False
				colvarPk_Habilitacoes1Ciclo.IsReadOnly = False
				schema.Columns.Add(colvarPk_Habilitacoes1Ciclo)

				' All four AnoLect columns are declared String, not Int32. Their properties pass
				' values through unchanged and return Nothing for NULL, with no HasValue
				' companion.
				Dim colvarAnoLect1Ano As New TableSchema.TableColumn(schema)
				colvarAnoLect1Ano.ColumnName = "AnoLect1Ano"
				colvarAnoLect1Ano.DataType = DbType.String
				colvarAnoLect1Ano.MaxLength = 0
				colvarAnoLect1Ano.AutoIncrement = False
				colvarAnoLect1Ano.IsNullable = True
				colvarAnoLect1Ano.IsPrimaryKey = False
				colvarAnoLect1Ano.IsForeignKey = False
				colvarAnoLect1Ano.IsReadOnly = False
				schema.Columns.Add(colvarAnoLect1Ano)

				Dim colvarAnoLect2Ano As New TableSchema.TableColumn(schema)
				colvarAnoLect2Ano.ColumnName = "AnoLect2Ano"
				colvarAnoLect2Ano.DataType = DbType.String
				colvarAnoLect2Ano.MaxLength = 0
				colvarAnoLect2Ano.AutoIncrement = False
				colvarAnoLect2Ano.IsNullable = True
				colvarAnoLect2Ano.IsPrimaryKey = False
				colvarAnoLect2Ano.IsForeignKey = False
				colvarAnoLect2Ano.IsReadOnly = False
				schema.Columns.Add(colvarAnoLect2Ano)

				Dim colvarAnoLect3Ano As New TableSchema.TableColumn(schema)
				colvarAnoLect3Ano.ColumnName = "AnoLect3Ano"
				colvarAnoLect3Ano.DataType = DbType.String
				colvarAnoLect3Ano.MaxLength = 0
				colvarAnoLect3Ano.AutoIncrement = False
				colvarAnoLect3Ano.IsNullable = True
				colvarAnoLect3Ano.IsPrimaryKey = False
				colvarAnoLect3Ano.IsForeignKey = False
				colvarAnoLect3Ano.IsReadOnly = False
				schema.Columns.Add(colvarAnoLect3Ano)

				Dim colvarAnoLect4Ano As New TableSchema.TableColumn(schema)
				colvarAnoLect4Ano.ColumnName = "AnoLect4Ano"
				colvarAnoLect4Ano.DataType = DbType.String
				colvarAnoLect4Ano.MaxLength = 0
				colvarAnoLect4Ano.AutoIncrement = False
				colvarAnoLect4Ano.IsNullable = True
				colvarAnoLect4Ano.IsPrimaryKey = False
				colvarAnoLect4Ano.IsForeignKey = False
				colvarAnoLect4Ano.IsReadOnly = False
				schema.Columns.Add(colvarAnoLect4Ano)

				' The two foreign keys are the only nullable Int32 columns here, which is why only
				' they get a HasValue companion and a mapping of NULL to 0.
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

				Dim colvarFk_Curriculo As New TableSchema.TableColumn(schema)
				colvarFk_Curriculo.ColumnName = "FK_Curriculo"
				colvarFk_Curriculo.DataType = DbType.Int32
				colvarFk_Curriculo.MaxLength = 0
				colvarFk_Curriculo.AutoIncrement = False
				colvarFk_Curriculo.IsNullable = True
				colvarFk_Curriculo.IsPrimaryKey = False
				colvarFk_Curriculo.IsForeignKey = True
				colvarFk_Curriculo.IsReadOnly = False
				colvarFk_Curriculo.ForeignKeyTableName = "D_Curriculoes"
				schema.Columns.Add(colvarFk_Curriculo)

				' Set only after all seven columns exist. The table is then registered with the
				' same provider under its table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_Habilitacoes1Ciclo", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema, so the metadata is built first if no record exists yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key column is non-nullable, so it is read directly as an Integer.
		''' </summary>
		<XmlAttribute("Pk_Habilitacoes1Ciclo")> _
		Public Property Pk_Habilitacoes1Ciclo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Habilitacoes1Ciclo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Habilitacoes1Ciclo, value)
			End Set
		End Property

		''' <summary>
		''' Returned as stored, or Nothing when NULL. Because the column is a string, any numeric
		''' use needs parsing by the caller.
		''' </summary>
		<XmlAttribute("AnoLect1Ano")> _
		Public Property AnoLect1Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoLect1Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoLect1Ano, value)
			End Set
		End Property

		<XmlAttribute("AnoLect2Ano")> _
		Public Property AnoLect2Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoLect2Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoLect2Ano, value)
			End Set
		End Property

		<XmlAttribute("AnoLect3Ano")> _
		Public Property AnoLect3Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoLect3Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoLect3Ano, value)
			End Set
		End Property

		<XmlAttribute("AnoLect4Ano")> _
		Public Property AnoLect4Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoLect4Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoLect4Ano, value)
			End Set
		End Property

		''' <summary>
		''' NULL maps to 0. Fk_AlunoHasValue distinguishes a missing link from a stored 0.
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
		''' Setting False writes NULL. Setting True writes 0 only if the column is currently NULL,
		''' so an existing key such as 57 is left unchanged.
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
		''' NULL reads as 0, the same as Fk_Aluno.
		''' </summary>
		<XmlAttribute("Fk_Curriculo")> _
		Public Property Fk_Curriculo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curriculo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Curriculo, value)
			End Set
		End Property

		''' <summary>
		''' Turning the flag on for a NULL column stores 0, which a save writes as a key value
		''' instead of NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_CurriculoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curriculo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curriculo)
				If Not value Then
					SetColumnValue(Columns.Fk_Curriculo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Curriculo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first Add in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_Habilitacoes1CicloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLect1AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLect2AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLect3AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLect4AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5, because FK_Aluno is the sixth column in this table. In the Habilitaco class it
		''' sits at index 4, so these indexes cannot be copied between classes.
		''' </summary>
		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CurriculoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Member names are spelled Fk_ and Pk_, while the strings use the FK_ and PK_ spelling of
		''' the schema. GetColumnValue and SetColumnValue receive the strings.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Habilitacoes1Ciclo As String = "PK_Habilitacoes1Ciclo"
			Public Shared AnoLect1Ano As String = "AnoLect1Ano"
			Public Shared AnoLect2Ano As String = "AnoLect2Ano"
			Public Shared AnoLect3Ano As String = "AnoLect3Ano"
			Public Shared AnoLect4Ano As String = "AnoLect4Ano"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Curriculo As String = "FK_Curriculo"
		End Structure
#End Region
	End Class
End Namespace
