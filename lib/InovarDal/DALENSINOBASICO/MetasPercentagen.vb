Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MetasPercentagens table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MetasPercentagen
		Inherits ActiveRecord(Of MetasPercentagen)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new unsaved record for M_MetasPercentagens. The schema is ensured, SetDefaults
		''' is applied, and MarkNew then makes a save insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. ForceDefaults runs only when useDatabaseDefaults is True, and the
		''' record is marked new either way.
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
		''' Loads by PK_MetaPercentagem through LoadByKey, without calling MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column name. Use the Columns strings, for example Columns.Fk_NivelEnsino
		''' for "FK_NivelEnsino".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the schema exists before the load and defaults
		''' steps run.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' The first shared access, for example from CreateQuery or a typed column property, builds
		''' the schema if no constructor has done so.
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
		''' The class is named MetasPercentagen, but the table and the name used to register the
		''' schema are both M_MetasPercentagens. Six columns are added, and the typed column indices
		''' 0 to 5 depend on their order.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_MetasPercentagens", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_MetaPercentagem As New TableSchema.TableColumn(schema)
				colvarPk_MetaPercentagem.ColumnName = "PK_MetaPercentagem"
				colvarPk_MetaPercentagem.DataType = DbType.Int32
				colvarPk_MetaPercentagem.MaxLength = 0
				colvarPk_MetaPercentagem.AutoIncrement = True
				colvarPk_MetaPercentagem.IsNullable = False
				colvarPk_MetaPercentagem.IsPrimaryKey = True
				colvarPk_MetaPercentagem.IsForeignKey = False
				colvarPk_MetaPercentagem.IsReadOnly = False
				schema.Columns.Add(colvarPk_MetaPercentagem)

				Dim colvarFk_Ano As New TableSchema.TableColumn(schema)
				colvarFk_Ano.ColumnName = "FK_Ano"
				colvarFk_Ano.DataType = DbType.Int32
				colvarFk_Ano.MaxLength = 0
				colvarFk_Ano.AutoIncrement = False
				colvarFk_Ano.IsNullable = True
				colvarFk_Ano.IsPrimaryKey = False
				colvarFk_Ano.IsForeignKey = False
				colvarFk_Ano.IsReadOnly = False
				schema.Columns.Add(colvarFk_Ano)

				' FK_Disciplina and FK_NivelEnsino reuse the column names from the M_Meta schema
				' but are defined separately for this table, with IsForeignKey False.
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

				Dim colvarFk_NivelEnsino As New TableSchema.TableColumn(schema)
				colvarFk_NivelEnsino.ColumnName = "FK_NivelEnsino"
				colvarFk_NivelEnsino.DataType = DbType.Int32
				colvarFk_NivelEnsino.MaxLength = 0
				colvarFk_NivelEnsino.AutoIncrement = False
				colvarFk_NivelEnsino.IsNullable = True
				colvarFk_NivelEnsino.IsPrimaryKey = False
				colvarFk_NivelEnsino.IsForeignKey = False
				colvarFk_NivelEnsino.IsReadOnly = False
				schema.Columns.Add(colvarFk_NivelEnsino)

				' Percentagem is the only Decimal column in this table; every other column here is
				' Int32.
				Dim colvarPercentagem As New TableSchema.TableColumn(schema)
				colvarPercentagem.ColumnName = "Percentagem"
				colvarPercentagem.DataType = DbType.Decimal
				colvarPercentagem.MaxLength = 0
				colvarPercentagem.AutoIncrement = False
				colvarPercentagem.IsNullable = True
				colvarPercentagem.IsPrimaryKey = False
				colvarPercentagem.IsForeignKey = False
				colvarPercentagem.IsReadOnly = False
				schema.Columns.Add(colvarPercentagem)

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

				' BaseSchema is set only after every column is added, and it is set before the
				' provider registration.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_MetasPercentagens", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over this table; reading Schema builds the schema first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a non-nullable Integer, matching its schema flags.
		''' </summary>
		<XmlAttribute("Pk_MetaPercentagem")> _
		Public Property Pk_MetaPercentagem() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_MetaPercentagem)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MetaPercentagem, value)
			End Set
		End Property

		''' <summary>
		''' A null FK_Ano reads as 0, so only Fk_AnoHasValue can distinguish a stored 0 from null.
		''' </summary>
		<XmlAttribute("Fk_Ano")> _
		Public Property Fk_Ano() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The value is read before writing so that True preserves an existing value: null
				' becomes 0, 3 stays 3, and False always writes null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If Not value Then
					SetColumnValue(Columns.Fk_Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Ano, 0)
				End If
			End Set
		End Property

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
		''' A null FK_NivelEnsino also reads as 0; check Fk_NivelEnsinoHasValue before treating 0 as
		''' a real value.
		''' </summary>
		<XmlAttribute("Fk_NivelEnsino")> _
		Public Property Fk_NivelEnsino() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_NivelEnsino, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_NivelEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If Not value Then
					SetColumnValue(Columns.Fk_NivelEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_NivelEnsino, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Applies the same pattern with Nullable(Of Decimal): a null percentage reads as 0. XML
		''' serialization of a null writes 0, which reads back as a stored 0 rather than null.
		''' </summary>
		<XmlAttribute("Percentagem")> _
		Public Property Percentagem() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Percentagem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.Percentagem, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property PercentagemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.Percentagem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null percentage stores 0, an existing value such as 12.5 is
				' left as it is, and setting False clears the column to null.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Percentagem)
				If Not value Then
					SetColumnValue(Columns.Percentagem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Percentagem, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' AnoLectivo is the last column added, and it follows the same 0-for-null rule as the
		''' other nullable integers.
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

		''' <summary>
		''' Setting False writes null. Setting True fills in 0 only when the column is null, so an
		''' existing value survives.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Columns(0) is PK_MetaPercentagem because that column is added first. If the adds are
		''' reordered, these indices point at different columns.
		''' </summary>
		Public Shared ReadOnly Property Pk_MetaPercentagemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is Percentagem, the fifth column added, between FK_NivelEnsino and AnoLectivo.
		''' </summary>
		Public Shared ReadOnly Property PercentagemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x satisfies the VB rule that a Structure has an instance member. The shared strings
		''' match the ColumnName values exactly, including the "PK_"/"FK_" casing.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_MetaPercentagem As String = "PK_MetaPercentagem"
			Public Shared Fk_Ano As String = "FK_Ano"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_NivelEnsino As String = "FK_NivelEnsino"
			Public Shared Percentagem As String = "Percentagem"
			Public Shared AnoLectivo As String = "AnoLectivo"
		End Structure
#End Region
	End Class
End Namespace
