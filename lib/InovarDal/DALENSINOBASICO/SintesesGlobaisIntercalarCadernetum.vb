Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_SintesesGlobaisIntercalarCaderneta table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SintesesGlobaisIntercalarCadernetum
		Inherits ActiveRecord(Of SintesesGlobaisIntercalarCadernetum)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record. The schema is ensured first, defaults are applied next, and
		''' MarkNew leaves the object flagged as not yet stored.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Bypasses InitSetDefaults. With True it forces defaults and with False it applies none,
		''' and both paths end in MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps SetDefaults so each defaulting constructor calls it the same way. The loading
		''' constructors call it before their load.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads by primary key. Without a MarkNew call, the new or loaded state comes from
		''' LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row matching one column value. columnName should be a value from Columns, such
		''' as Columns.AnoLectivo.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point used by every constructor and by the static Schema property. It
		''' delegates to GetTableSchema, which is idempotent after the first build.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand, which lets static members such as CreateQuery run before
		''' any record exists.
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
			' One-time guard. After initialization, repeat calls neither rebuild the columns nor
			' register the schema again.
			If Not IsSchemaInitialized Then
				' The provider named here is the one the schema is later registered with, and the
				' two names must match.
				Dim schema As New TableSchema.Table("M_SintesesGlobaisIntercalarCaderneta", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Add order sets each column's index, and the typed column properties read by
				' index. The key is index 0.
				Dim colvarPk_StinteseGlobaisIntercalar As New TableSchema.TableColumn(schema)
				colvarPk_StinteseGlobaisIntercalar.ColumnName = "PK_StinteseGlobaisIntercalar"
				colvarPk_StinteseGlobaisIntercalar.DataType = DbType.Int32
				colvarPk_StinteseGlobaisIntercalar.MaxLength = 0
				' Identity key, generated by the database and not nullable.
				colvarPk_StinteseGlobaisIntercalar.AutoIncrement = True
				colvarPk_StinteseGlobaisIntercalar.IsNullable = False
				colvarPk_StinteseGlobaisIntercalar.IsPrimaryKey = True
				colvarPk_StinteseGlobaisIntercalar.IsForeignKey = False
				colvarPk_StinteseGlobaisIntercalar.IsReadOnly = False
				schema.Columns.Add(colvarPk_StinteseGlobaisIntercalar)

				' Index 1, a nullable Int32. A null reads back as 0.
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

				' Index 2, a nullable Int32 stored without relation metadata.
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

				' Index 3. This table places FK_ConfiguracoesSintesesCaderneta before the period
				' texts, while the final table places it after them.
				Dim colvarFk_ConfiguracoesSintesesCaderneta As New TableSchema.TableColumn(schema)
				colvarFk_ConfiguracoesSintesesCaderneta.ColumnName = "FK_ConfiguracoesSintesesCaderneta"
				colvarFk_ConfiguracoesSintesesCaderneta.DataType = DbType.Int32
				colvarFk_ConfiguracoesSintesesCaderneta.MaxLength = 0
				colvarFk_ConfiguracoesSintesesCaderneta.AutoIncrement = False
				colvarFk_ConfiguracoesSintesesCaderneta.IsNullable = True
				colvarFk_ConfiguracoesSintesesCaderneta.IsPrimaryKey = False
				colvarFk_ConfiguracoesSintesesCaderneta.IsForeignKey = False
				colvarFk_ConfiguracoesSintesesCaderneta.IsReadOnly = False
				schema.Columns.Add(colvarFk_ConfiguracoesSintesesCaderneta)

				' Indexes 4 to 6 hold the period 1, 2 and 3 texts. Each is a nullable string
				' returned unchanged.
				Dim colvarSinteseGlobalIntercalarPeriodo1 As New TableSchema.TableColumn(schema)
				colvarSinteseGlobalIntercalarPeriodo1.ColumnName = "SinteseGlobalIntercalarPeriodo1"
				colvarSinteseGlobalIntercalarPeriodo1.DataType = DbType.String
				colvarSinteseGlobalIntercalarPeriodo1.MaxLength = 0
				colvarSinteseGlobalIntercalarPeriodo1.AutoIncrement = False
				colvarSinteseGlobalIntercalarPeriodo1.IsNullable = True
				colvarSinteseGlobalIntercalarPeriodo1.IsPrimaryKey = False
				colvarSinteseGlobalIntercalarPeriodo1.IsForeignKey = False
				colvarSinteseGlobalIntercalarPeriodo1.IsReadOnly = False
				schema.Columns.Add(colvarSinteseGlobalIntercalarPeriodo1)

				Dim colvarSinteseGlobalIntercalarPeriodo2 As New TableSchema.TableColumn(schema)
				colvarSinteseGlobalIntercalarPeriodo2.ColumnName = "SinteseGlobalIntercalarPeriodo2"
				colvarSinteseGlobalIntercalarPeriodo2.DataType = DbType.String
				colvarSinteseGlobalIntercalarPeriodo2.MaxLength = 0
				colvarSinteseGlobalIntercalarPeriodo2.AutoIncrement = False
				colvarSinteseGlobalIntercalarPeriodo2.IsNullable = True
				colvarSinteseGlobalIntercalarPeriodo2.IsPrimaryKey = False
				colvarSinteseGlobalIntercalarPeriodo2.IsForeignKey = False
				colvarSinteseGlobalIntercalarPeriodo2.IsReadOnly = False
				schema.Columns.Add(colvarSinteseGlobalIntercalarPeriodo2)

				' Period 3 at index 6. Its accessor reads Columns(6), so it must stay the last
				' text column.
				Dim colvarSinteseGlobalIntercalarPeriodo3 As New TableSchema.TableColumn(schema)
				colvarSinteseGlobalIntercalarPeriodo3.ColumnName = "SinteseGlobalIntercalarPeriodo3"
				colvarSinteseGlobalIntercalarPeriodo3.DataType = DbType.String
				colvarSinteseGlobalIntercalarPeriodo3.MaxLength = 0
				colvarSinteseGlobalIntercalarPeriodo3.AutoIncrement = False
				colvarSinteseGlobalIntercalarPeriodo3.IsNullable = True
				colvarSinteseGlobalIntercalarPeriodo3.IsPrimaryKey = False
				colvarSinteseGlobalIntercalarPeriodo3.IsForeignKey = False
				colvarSinteseGlobalIntercalarPeriodo3.IsReadOnly = False
				schema.Columns.Add(colvarSinteseGlobalIntercalarPeriodo3)

				' Index 7, the last column. A new column appended after it would take index 8.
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

				' BaseSchema is returned by the Schema property, which rebuilds only while it is
				' Nothing.
				BaseSchema = schema
				' Registers the schema with the provider under the table name. Because it sits
				' inside the guard, it runs once per build.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_SintesesGlobaisIntercalarCaderneta", schema)
			End If
		End Sub

		''' <summary>
		''' Hands back a fresh Query for this table. Schema is read first, so the table is described
		''' before the query is built.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Plain Integer read without null handling. The XML attribute
		''' "Pk_StinteseGlobaisIntercalar" differs in case from the database column
		''' "PK_StinteseGlobaisIntercalar".
		''' </summary>
		<XmlAttribute("Pk_StinteseGlobaisIntercalar")> _
		Public Property Pk_StinteseGlobaisIntercalar() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_StinteseGlobaisIntercalar)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_StinteseGlobaisIntercalar, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' Returns 0 for a null column, so 0 is ambiguous. AnoLectivoHasValue resolves it.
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

		''' <summary>
		''' Not serialized. It reflects whether AnoLectivo's column is non-null and holds no state
		''' of its own.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column. True writes 0 only into a null column, so an existing
				' value such as 4 is preserved.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
				' Null maps to 0. Clearing the column back to null takes Fk_MatriculaHasValue =
				' False.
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

		<XmlIgnore()> _
		Public Property Fk_MatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True only fills a null column with 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ConfiguracoesSintesesCaderneta")> _
		Public Property Fk_ConfiguracoesSintesesCaderneta() As Integer
			Get
				' Null maps to 0, like the other nullable integer properties in this class.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ConfiguracoesSintesesCaderneta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ConfiguracoesSintesesCaderneta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ConfiguracoesSintesesCadernetaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ConfiguracoesSintesesCaderneta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null. True leaves an existing value and writes 0 only when none is
				' present.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ConfiguracoesSintesesCaderneta)
				If Not value Then
					SetColumnValue(Columns.Fk_ConfiguracoesSintesesCaderneta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ConfiguracoesSintesesCaderneta, 0)
				End If
			End Set
		End Property

		<XmlAttribute("SinteseGlobalIntercalarPeriodo1")> _
		Public Property SinteseGlobalIntercalarPeriodo1() As String
			Get
				' Period 1 text, passed through as stored, so null stays Nothing.
				Return GetColumnValue(Of String)(Columns.SinteseGlobalIntercalarPeriodo1)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SinteseGlobalIntercalarPeriodo1, value)
			End Set
		End Property

		''' <summary>
		''' Period 2 text at column index 5, handled like period 1.
		''' </summary>
		<XmlAttribute("SinteseGlobalIntercalarPeriodo2")> _
		Public Property SinteseGlobalIntercalarPeriodo2() As String
			Get
				Return GetColumnValue(Of String)(Columns.SinteseGlobalIntercalarPeriodo2)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SinteseGlobalIntercalarPeriodo2, value)
			End Set
		End Property

		''' <summary>
		''' Period 3 text at column index 6. Nothing here ties the three period values together.
		''' </summary>
		<XmlAttribute("SinteseGlobalIntercalarPeriodo3")> _
		Public Property SinteseGlobalIntercalarPeriodo3() As String
			Get
				Return GetColumnValue(Of String)(Columns.SinteseGlobalIntercalarPeriodo3)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SinteseGlobalIntercalarPeriodo3, value)
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' Null maps to 0. The setter always writes a non-null Integer.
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
				' False stores null. True fills a null column with 0 and otherwise changes
				' nothing.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Reads Columns(0), so it relies on the key being added first.
		''' </summary>
		Public Shared ReadOnly Property Pk_StinteseGlobaisIntercalarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2, matching the third Add call.
		''' </summary>
		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 in this table. The final table keeps the same column name at index 6, so never
		''' copy indexes between the two classes.
		''' </summary>
		Public Shared ReadOnly Property Fk_ConfiguracoesSintesesCadernetaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Indexes 4, 5 and 6 follow periods 1, 2 and 3, in the order added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property SinteseGlobalIntercalarPeriodo1Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property SinteseGlobalIntercalarPeriodo2Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6, period 3.
		''' </summary>
		Public Shared ReadOnly Property SinteseGlobalIntercalarPeriodo3Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7, the last column added.
		''' </summary>
		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name strings used by the accessors and by LoadByParam. Each must equal the
		''' ColumnName set in GetTableSchema, for example "FK_Aluno".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' This field exists because Visual Basic structures need at least one instance field.
			''' Only the shared names are used.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_StinteseGlobaisIntercalar As String = "PK_StinteseGlobaisIntercalar"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared Fk_ConfiguracoesSintesesCaderneta As String = "FK_ConfiguracoesSintesesCaderneta"
			Public Shared SinteseGlobalIntercalarPeriodo1 As String = "SinteseGlobalIntercalarPeriodo1"
			Public Shared SinteseGlobalIntercalarPeriodo2 As String = "SinteseGlobalIntercalarPeriodo2"
			Public Shared SinteseGlobalIntercalarPeriodo3 As String = "SinteseGlobalIntercalarPeriodo3"
			Public Shared Fk_Aluno As String = "FK_Aluno"
		End Structure
#End Region
	End Class
End Namespace
