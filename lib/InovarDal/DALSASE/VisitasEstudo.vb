Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_VisitasEstudo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VisitasEstudo
		Inherits ActiveRecord(Of VisitasEstudo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record for insertion. The schema is ensured first because defaults and
		''' column storage depend on it. Then the base-class defaults are applied, and the record is
		''' flagged new so that saving it inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is True, ForceDefaults takes the place of the usual
		''' InitSetDefaults step. When it is False, neither default step runs, so the columns start
		''' with nothing applied. The record is marked new in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Every constructor that wants the standard defaults goes through this one call to the
		''' base SetDefaults. The useDatabaseDefaults constructor is the only one that skips it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key. MarkNew is not called here, so the instance
		''' stands for the loaded row rather than a fresh insert. Defaults are applied before the
		''' load, so the load runs against an already initialised record.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching columnName against columnValue. Pass one of the strings from the
		''' Columns structure, such as Columns.Turmas, so that the name matches a column added in
		''' GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Runs at the start of every constructor and from Schema. It only delegates, and
		''' GetTableSchema does nothing once the schema is initialised, so repeated calls cost
		''' little.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the shared schema lazily: while BaseSchema is still Nothing, SetSQLProps fills
		''' it. CreateQuery and every typed column accessor read through this property, so they work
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
		''' The IsSchemaInitialized guard makes the body run only once per type. Columns are added
		''' in a fixed order, and the typed column accessors index into exactly that order.
		''' Inserting, removing or reordering a column here shifts every index after it.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named SubSonicProviderSase. The schema is
				' registered with the same provider name at the end of this method, and the two
				' names must stay identical.
				Dim schema As New TableSchema.Table("S_VisitasEstudo", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is a non-nullable, auto-increment Int32, so the database assigns its
				' value on insert. It is added first and therefore sits at index 0.
				Dim colvarPk_VisitasEstudo As New TableSchema.TableColumn(schema)
				colvarPk_VisitasEstudo.ColumnName = "PK_VisitasEstudo"
				colvarPk_VisitasEstudo.DataType = DbType.Int32
				colvarPk_VisitasEstudo.MaxLength = 0
				colvarPk_VisitasEstudo.AutoIncrement = True
				colvarPk_VisitasEstudo.IsNullable = False
				colvarPk_VisitasEstudo.IsPrimaryKey = True
				colvarPk_VisitasEstudo.IsForeignKey = False
				colvarPk_VisitasEstudo.IsReadOnly = False
				schema.Columns.Add(colvarPk_VisitasEstudo)

				' Ano is stored as a nullable string rather than a number, at index 1. Its
				' property applies no substitute for null, unlike the numeric columns.
				Dim colvarAno As New TableSchema.TableColumn(schema)
				colvarAno.ColumnName = "Ano"
				colvarAno.DataType = DbType.String
				colvarAno.MaxLength = 0
				colvarAno.AutoIncrement = False
				colvarAno.IsNullable = True
				colvarAno.IsPrimaryKey = False
				colvarAno.IsForeignKey = False
				colvarAno.IsReadOnly = False
				schema.Columns.Add(colvarAno)

				' AnoLectivo is a nullable Int32 at index 2. Because it can be null, its property
				' is paired with AnoLectivoHasValue.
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

				' Data is a nullable DateTime at index 3. Its property maps a null column to 1
				' January 1900.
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

				' The four Despesa columns take indexes 4 to 7 in this order. Note the capital L
				' in DespesaALunoEscB, which must match the string in Columns exactly.
				Dim colvarDespesaAlunoEscA As New TableSchema.TableColumn(schema)
				colvarDespesaAlunoEscA.ColumnName = "DespesaAlunoEscA"
				colvarDespesaAlunoEscA.DataType = DbType.Decimal
				colvarDespesaAlunoEscA.MaxLength = 0
				colvarDespesaAlunoEscA.AutoIncrement = False
				colvarDespesaAlunoEscA.IsNullable = True
				colvarDespesaAlunoEscA.IsPrimaryKey = False
				colvarDespesaAlunoEscA.IsForeignKey = False
				colvarDespesaAlunoEscA.IsReadOnly = False
				schema.Columns.Add(colvarDespesaAlunoEscA)

				Dim colvarDespesaALunoEscB As New TableSchema.TableColumn(schema)
				colvarDespesaALunoEscB.ColumnName = "DespesaALunoEscB"
				colvarDespesaALunoEscB.DataType = DbType.Decimal
				colvarDespesaALunoEscB.MaxLength = 0
				colvarDespesaALunoEscB.AutoIncrement = False
				colvarDespesaALunoEscB.IsNullable = True
				colvarDespesaALunoEscB.IsPrimaryKey = False
				colvarDespesaALunoEscB.IsForeignKey = False
				colvarDespesaALunoEscB.IsReadOnly = False
				schema.Columns.Add(colvarDespesaALunoEscB)

				Dim colvarDespesaPrevistaEscA As New TableSchema.TableColumn(schema)
				colvarDespesaPrevistaEscA.ColumnName = "DespesaPrevistaEscA"
				colvarDespesaPrevistaEscA.DataType = DbType.Decimal
				colvarDespesaPrevistaEscA.MaxLength = 0
				colvarDespesaPrevistaEscA.AutoIncrement = False
				colvarDespesaPrevistaEscA.IsNullable = True
				colvarDespesaPrevistaEscA.IsPrimaryKey = False
				colvarDespesaPrevistaEscA.IsForeignKey = False
				colvarDespesaPrevistaEscA.IsReadOnly = False
				schema.Columns.Add(colvarDespesaPrevistaEscA)

				Dim colvarDespesaPrevistaEscB As New TableSchema.TableColumn(schema)
				colvarDespesaPrevistaEscB.ColumnName = "DespesaPrevistaEscB"
				colvarDespesaPrevistaEscB.DataType = DbType.Decimal
				colvarDespesaPrevistaEscB.MaxLength = 0
				colvarDespesaPrevistaEscB.AutoIncrement = False
				colvarDespesaPrevistaEscB.IsNullable = True
				colvarDespesaPrevistaEscB.IsPrimaryKey = False
				colvarDespesaPrevistaEscB.IsForeignKey = False
				colvarDespesaPrevistaEscB.IsReadOnly = False
				schema.Columns.Add(colvarDespesaPrevistaEscB)

				' Flagged as a foreign key to S_EscolaAgrupamento. Only the target table name is
				' recorded; no referenced column is set. It sits at index 8.
				Dim colvarFk_EscolaAgrupamento As New TableSchema.TableColumn(schema)
				colvarFk_EscolaAgrupamento.ColumnName = "FK_EscolaAgrupamento"
				colvarFk_EscolaAgrupamento.DataType = DbType.Int32
				colvarFk_EscolaAgrupamento.MaxLength = 0
				colvarFk_EscolaAgrupamento.AutoIncrement = False
				colvarFk_EscolaAgrupamento.IsNullable = True
				colvarFk_EscolaAgrupamento.IsPrimaryKey = False
				colvarFk_EscolaAgrupamento.IsForeignKey = True
				colvarFk_EscolaAgrupamento.IsReadOnly = False
				colvarFk_EscolaAgrupamento.ForeignKeyTableName = "S_EscolaAgrupamento"
				schema.Columns.Add(colvarFk_EscolaAgrupamento)

				' The foreign key to S_Trimestre sits at index 9. Both foreign keys are nullable,
				' so a row can exist without either link.
				Dim colvarFk_Trimestre As New TableSchema.TableColumn(schema)
				colvarFk_Trimestre.ColumnName = "FK_Trimestre"
				colvarFk_Trimestre.DataType = DbType.Int32
				colvarFk_Trimestre.MaxLength = 0
				colvarFk_Trimestre.AutoIncrement = False
				colvarFk_Trimestre.IsNullable = True
				colvarFk_Trimestre.IsPrimaryKey = False
				colvarFk_Trimestre.IsForeignKey = True
				colvarFk_Trimestre.IsReadOnly = False
				colvarFk_Trimestre.ForeignKeyTableName = "S_Trimestre"
				schema.Columns.Add(colvarFk_Trimestre)

				' Local and TipoDespesa are nullable strings at indexes 10 and 11.
				Dim colvarLocal As New TableSchema.TableColumn(schema)
				colvarLocal.ColumnName = "Local"
				colvarLocal.DataType = DbType.String
				colvarLocal.MaxLength = 0
				colvarLocal.AutoIncrement = False
				colvarLocal.IsNullable = True
				colvarLocal.IsPrimaryKey = False
				colvarLocal.IsForeignKey = False
				colvarLocal.IsReadOnly = False
				schema.Columns.Add(colvarLocal)

				Dim colvarTipoDespesa As New TableSchema.TableColumn(schema)
				colvarTipoDespesa.ColumnName = "TipoDespesa"
				colvarTipoDespesa.DataType = DbType.String
				colvarTipoDespesa.MaxLength = 0
				colvarTipoDespesa.AutoIncrement = False
				colvarTipoDespesa.IsNullable = True
				colvarTipoDespesa.IsPrimaryKey = False
				colvarTipoDespesa.IsForeignKey = False
				colvarTipoDespesa.IsReadOnly = False
				schema.Columns.Add(colvarTipoDespesa)

				' TotalAlunosSubsidiados is typed Decimal rather than an integer count and sits at
				' index 12. The three Total columns that follow take indexes 13 to 15.
				Dim colvarTotalAlunosSubsidiados As New TableSchema.TableColumn(schema)
				colvarTotalAlunosSubsidiados.ColumnName = "TotalAlunosSubsidiados"
				colvarTotalAlunosSubsidiados.DataType = DbType.Decimal
				colvarTotalAlunosSubsidiados.MaxLength = 0
				colvarTotalAlunosSubsidiados.AutoIncrement = False
				colvarTotalAlunosSubsidiados.IsNullable = True
				colvarTotalAlunosSubsidiados.IsPrimaryKey = False
				colvarTotalAlunosSubsidiados.IsForeignKey = False
				colvarTotalAlunosSubsidiados.IsReadOnly = False
				schema.Columns.Add(colvarTotalAlunosSubsidiados)

				Dim colvarTotalDespesa As New TableSchema.TableColumn(schema)
				colvarTotalDespesa.ColumnName = "TotalDespesa"
				colvarTotalDespesa.DataType = DbType.Decimal
				colvarTotalDespesa.MaxLength = 0
				colvarTotalDespesa.AutoIncrement = False
				colvarTotalDespesa.IsNullable = True
				colvarTotalDespesa.IsPrimaryKey = False
				colvarTotalDespesa.IsForeignKey = False
				colvarTotalDespesa.IsReadOnly = False
				schema.Columns.Add(colvarTotalDespesa)

				Dim colvarTotalEscA As New TableSchema.TableColumn(schema)
				colvarTotalEscA.ColumnName = "TotalEscA"
				colvarTotalEscA.DataType = DbType.Decimal
				colvarTotalEscA.MaxLength = 0
				colvarTotalEscA.AutoIncrement = False
				colvarTotalEscA.IsNullable = True
				colvarTotalEscA.IsPrimaryKey = False
				colvarTotalEscA.IsForeignKey = False
				colvarTotalEscA.IsReadOnly = False
				schema.Columns.Add(colvarTotalEscA)

				Dim colvarTotalEscB As New TableSchema.TableColumn(schema)
				colvarTotalEscB.ColumnName = "TotalEscB"
				colvarTotalEscB.DataType = DbType.Decimal
				colvarTotalEscB.MaxLength = 0
				colvarTotalEscB.AutoIncrement = False
				colvarTotalEscB.IsNullable = True
				colvarTotalEscB.IsPrimaryKey = False
				colvarTotalEscB.IsForeignKey = False
				colvarTotalEscB.IsReadOnly = False
				schema.Columns.Add(colvarTotalEscB)

				' Turmas is the last column, at index 16, which gives the schema 17 columns in
				' all.
				Dim colvarTurmas As New TableSchema.TableColumn(schema)
				colvarTurmas.ColumnName = "Turmas"
				colvarTurmas.DataType = DbType.String
				colvarTurmas.MaxLength = 0
				colvarTurmas.AutoIncrement = False
				colvarTurmas.IsNullable = True
				colvarTurmas.IsPrimaryKey = False
				colvarTurmas.IsForeignKey = False
				colvarTurmas.IsReadOnly = False
				schema.Columns.Add(colvarTurmas)

				' BaseSchema is assigned before the provider registration, so from here on Schema
				' returns the finished table.
				BaseSchema = schema
				' Registers the schema under the table name with the same provider that was passed
				' to the table constructor.
				DataService.Providers("SubSonicProviderSase").AddSchema("S_VisitasEstudo", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a query over this table. Going through Schema guarantees the schema exists before
		''' the query is created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a plain Integer, with none of the nullable handling the other numeric
		''' columns use.
		''' </summary>
		<XmlAttribute("Pk_VisitasEstudo")> _
		Public Property Pk_VisitasEstudo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_VisitasEstudo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VisitasEstudo, value)
			End Set
		End Property

		''' <summary>
		''' The stored string is returned as is, with no substitute for a null column, unlike the
		''' numeric properties.
		''' </summary>
		<XmlAttribute("Ano")> _
		Public Property Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Ano, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' A null column reads as 0, so a stored 0 and a missing value look the same here.
				' Check AnoLectivoHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Assigning any Integer, including 0, stores a value. Only setting
				' AnoLectivoHasValue to False puts null back.
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML because it only reports whether AnoLectivo is null. Setting False
		''' writes null. Setting True writes 0 only when the column is null and leaves an existing
		''' value alone. Example: with AnoLectivo at 2010, True keeps 2010, while False makes
		''' AnoLectivo read 0 and this property read False.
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

		''' <summary>
		''' Serialised as an XML attribute through the getter, so a null column is written as the
		''' 1900-01-01 placeholder. The HasValue flag is ignored by XML, so nullness is not carried.
		''' </summary>
		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				' A null Data reads as 1 January 1900, not DateTime.MinValue. Callers that test
				' for that date should use DataHasValue instead.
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

		''' <summary>
		''' Setting True on a null Data stores 1 January 1900, the same value the getter already
		''' shows for null. The visible Data value does not change, but the column stops being null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' For this and every other Decimal column, null reads as 0. The companion HasValue
		''' property is the only way to tell a stored 0 from null.
		''' </summary>
		<XmlAttribute("DespesaAlunoEscA")> _
		Public Property DespesaAlunoEscA() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.DespesaAlunoEscA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.DespesaAlunoEscA, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same rule as the other HasValue setters: False clears the column to null,
		''' and True fills in 0 only when it is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DespesaAlunoEscAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.DespesaAlunoEscA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.DespesaAlunoEscA)
				If Not value Then
					SetColumnValue(Columns.DespesaAlunoEscA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DespesaAlunoEscA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The property and the column string both keep the spelling DespesaALunoEscB. Renaming one
		''' without the other breaks the lookup by name.
		''' </summary>
		<XmlAttribute("DespesaALunoEscB")> _
		Public Property DespesaALunoEscB() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.DespesaALunoEscB)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.DespesaALunoEscB, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on an existing amount, for example 12.5, leaves 12.5 unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property DespesaALunoEscBHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.DespesaALunoEscB) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.DespesaALunoEscB)
				If Not value Then
					SetColumnValue(Columns.DespesaALunoEscB, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DespesaALunoEscB, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null expected amount reads as 0, the same as a stored 0.
		''' </summary>
		<XmlAttribute("DespesaPrevistaEscA")> _
		Public Property DespesaPrevistaEscA() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.DespesaPrevistaEscA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.DespesaPrevistaEscA, value)
			End Set
		End Property

		''' <summary>
		''' False clears DespesaPrevistaEscA to null; True fills in 0 only if it is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DespesaPrevistaEscAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.DespesaPrevistaEscA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.DespesaPrevistaEscA)
				If Not value Then
					SetColumnValue(Columns.DespesaPrevistaEscA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DespesaPrevistaEscA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 mapping as DespesaPrevistaEscA, applied to its B counterpart.
		''' </summary>
		<XmlAttribute("DespesaPrevistaEscB")> _
		Public Property DespesaPrevistaEscB() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.DespesaPrevistaEscB)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.DespesaPrevistaEscB, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so the serialised form shows 0 for both a null and a stored 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property DespesaPrevistaEscBHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.DespesaPrevistaEscB) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.DespesaPrevistaEscB)
				If Not value Then
					SetColumnValue(Columns.DespesaPrevistaEscB, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DespesaPrevistaEscB, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A missing link reads as 0 rather than null. Use Fk_EscolaAgrupamentoHasValue to see
		''' whether the foreign key is actually set.
		''' </summary>
		<XmlAttribute("Fk_EscolaAgrupamento")> _
		Public Property Fk_EscolaAgrupamento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaAgrupamento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EscolaAgrupamento, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on an unlinked row writes 0 as the key value. Setting False clears the link
		''' back to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EscolaAgrupamentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaAgrupamento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaAgrupamento)
				If Not value Then
					SetColumnValue(Columns.Fk_EscolaAgrupamento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EscolaAgrupamento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null link to S_Trimestre reads as 0, just like the other foreign key.
		''' </summary>
		<XmlAttribute("Fk_Trimestre")> _
		Public Property Fk_Trimestre() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Trimestre)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Trimestre, value)
			End Set
		End Property

		''' <summary>
		''' Same rule as the other HasValue setters: True writes 0 only when the column is null, and
		''' False clears it.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TrimestreHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Trimestre) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Trimestre)
				If Not value Then
					SetColumnValue(Columns.Fk_Trimestre, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Trimestre, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A nullable string returned without substitution.
		''' </summary>
		<XmlAttribute("Local")> _
		Public Property Local() As String
			Get
				Return GetColumnValue(Of String)(Columns.Local)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Local, value)
			End Set
		End Property

		''' <summary>
		''' TipoDespesa is free text here; no set of allowed values is enforced by this class.
		''' </summary>
		<XmlAttribute("TipoDespesa")> _
		Public Property TipoDespesa() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoDespesa)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoDespesa, value)
			End Set
		End Property

		''' <summary>
		''' Stored as Decimal, so fractional values are accepted. Null reads as 0.
		''' </summary>
		<XmlAttribute("TotalAlunosSubsidiados")> _
		Public Property TotalAlunosSubsidiados() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.TotalAlunosSubsidiados)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.TotalAlunosSubsidiados, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True fills in 0 only when it is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property TotalAlunosSubsidiadosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.TotalAlunosSubsidiados) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.TotalAlunosSubsidiados)
				If Not value Then
					SetColumnValue(Columns.TotalAlunosSubsidiados, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalAlunosSubsidiados, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' TotalDespesa is stored independently of the other amounts; nothing here computes it from
		''' them.
		''' </summary>
		<XmlAttribute("TotalDespesa")> _
		Public Property TotalDespesa() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.TotalDespesa)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.TotalDespesa, value)
			End Set
		End Property

		''' <summary>
		''' Lets callers tell an unset total from a stored 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property TotalDespesaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.TotalDespesa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.TotalDespesa)
				If Not value Then
					SetColumnValue(Columns.TotalDespesa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalDespesa, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' TotalEscA is kept independently of the Despesa columns; null reads as 0.
		''' </summary>
		<XmlAttribute("TotalEscA")> _
		Public Property TotalEscA() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.TotalEscA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.TotalEscA, value)
			End Set
		End Property

		''' <summary>
		''' Same nullness rule as the other HasValue pairs.
		''' </summary>
		<XmlIgnore()> _
		Public Property TotalEscAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.TotalEscA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.TotalEscA)
				If Not value Then
					SetColumnValue(Columns.TotalEscA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalEscA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, like TotalEscA.
		''' </summary>
		<XmlAttribute("TotalEscB")> _
		Public Property TotalEscB() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.TotalEscB)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.TotalEscB, value)
			End Set
		End Property

		''' <summary>
		''' False clears TotalEscB; True leaves an existing amount unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property TotalEscBHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.TotalEscB) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.TotalEscB)
				If Not value Then
					SetColumnValue(Columns.TotalEscB, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalEscB, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Stored as a single string; this class applies no splitting or parsing to it.
		''' </summary>
		<XmlAttribute("Turmas")> _
		Public Property Turmas() As String
			Get
				Return GetColumnValue(Of String)(Columns.Turmas)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Turmas, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first column added in GetTableSchema, and each accessor below relies
		''' on that order. Reading through Schema builds the schema if needed.
		''' </summary>
		Public Shared ReadOnly Property Pk_VisitasEstudoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DespesaAlunoEscAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DespesaALunoEscBColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property DespesaPrevistaEscAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property DespesaPrevistaEscBColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' This shows the order dependency: index 8 is FK_EscolaAgrupamento because it was the
		''' ninth Columns.Add call.
		''' </summary>
		Public Shared ReadOnly Property Fk_EscolaAgrupamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TrimestreColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property LocalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property TipoDespesaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property TotalAlunosSubsidiadosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property TotalDespesaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property TotalEscAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property TotalEscBColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		''' <summary>
		''' Index 16 is the last one and matches Turmas.
		''' </summary>
		Public Shared ReadOnly Property TurmasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column-name strings that every property passes to GetColumnValue and
		''' SetColumnValue. Each must equal the ColumnName set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB structure must declare at least one instance member, so this field exists only
			''' to let Columns compile. The useful members are all Shared.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' The field is spelled Pk_VisitasEstudo, but the value matches the schema's spelling,
			''' PK_VisitasEstudo.
			''' </summary>
			Public Shared Pk_VisitasEstudo As String = "PK_VisitasEstudo"
			Public Shared Ano As String = "Ano"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Data As String = "Data"
			Public Shared DespesaAlunoEscA As String = "DespesaAlunoEscA"
			Public Shared DespesaALunoEscB As String = "DespesaALunoEscB"
			Public Shared DespesaPrevistaEscA As String = "DespesaPrevistaEscA"
			Public Shared DespesaPrevistaEscB As String = "DespesaPrevistaEscB"
			''' <summary>
			''' The value uses the FK_ prefix of the schema column, not the field's Fk_ spelling.
			''' </summary>
			Public Shared Fk_EscolaAgrupamento As String = "FK_EscolaAgrupamento"
			Public Shared Fk_Trimestre As String = "FK_Trimestre"
			Public Shared Local As String = "Local"
			Public Shared TipoDespesa As String = "TipoDespesa"
			Public Shared TotalAlunosSubsidiados As String = "TotalAlunosSubsidiados"
			Public Shared TotalDespesa As String = "TotalDespesa"
			Public Shared TotalEscA As String = "TotalEscA"
			Public Shared TotalEscB As String = "TotalEscB"
			Public Shared Turmas As String = "Turmas"
		End Structure
#End Region
	End Class
End Namespace
