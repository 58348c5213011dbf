Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_DescritorMetaDia table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DescritorMetaDium
		Inherits ActiveRecord(Of DescritorMetaDium)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. Building the schema comes first because SetDefaults and
		''' MarkNew depend on its registered columns. Defaults are then applied, and the record is
		''' flagged new so that saving it inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, the record gets no defaults, which differs from the
		''' parameterless constructor. When it is True, ForceDefaults replaces SetDefaults. MarkNew
		''' runs either way.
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
		''' SetDefaults runs before LoadByKey, so columns the load does not fill keep their
		''' defaults. MarkNew is not called on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads through a column name and value instead of the key. Using a Columns string as the
		''' name keeps it consistent with the schema built below.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called by every constructor. The work is guarded by IsSchemaInitialized inside
		''' GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Builds the schema on first use. Shared members such as CreateQuery and the Typed
				' Columns properties therefore work with no instance created.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Uses the SubSonicProviderEnsinoBasico provider for the table and again for
				' registration below; both names must stay the same.
				Dim schema As New TableSchema.Table("M_DescritorMetaDia", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The Add order fixes each column's index for the Typed Columns properties: key 0,
				' DiaDoAno 1, FK_DescritorMetaMes 2, FK_Turma 3, Ativo 4, Dia 5.
				Dim colvarPk_DescritorMetaDia As New TableSchema.TableColumn(schema)
				colvarPk_DescritorMetaDia.ColumnName = "PK_DescritorMetaDia"
				colvarPk_DescritorMetaDia.DataType = DbType.Int32
				colvarPk_DescritorMetaDia.MaxLength = 0
				colvarPk_DescritorMetaDia.AutoIncrement = True
				colvarPk_DescritorMetaDia.IsNullable = False
				colvarPk_DescritorMetaDia.IsPrimaryKey = True
				colvarPk_DescritorMetaDia.IsForeignKey = False
				colvarPk_DescritorMetaDia.IsReadOnly = False
				schema.Columns.Add(colvarPk_DescritorMetaDia)

				' DiaDoAno is a DateTime column, while Dia further down is an Int32 column; the
				' two are separate fields.
				Dim colvarDiaDoAno As New TableSchema.TableColumn(schema)
				colvarDiaDoAno.ColumnName = "DiaDoAno"
				colvarDiaDoAno.DataType = DbType.DateTime
				colvarDiaDoAno.MaxLength = 0
				colvarDiaDoAno.AutoIncrement = False
				colvarDiaDoAno.IsNullable = True
				colvarDiaDoAno.IsPrimaryKey = False
				colvarDiaDoAno.IsForeignKey = False
				colvarDiaDoAno.IsReadOnly = False
				schema.Columns.Add(colvarDiaDoAno)

				' Both FK_ columns are plain nullable integers with IsForeignKey False, so no
				' relation is declared in this schema.
				Dim colvarFk_DescritorMetaMes As New TableSchema.TableColumn(schema)
				colvarFk_DescritorMetaMes.ColumnName = "FK_DescritorMetaMes"
				colvarFk_DescritorMetaMes.DataType = DbType.Int32
				colvarFk_DescritorMetaMes.MaxLength = 0
				colvarFk_DescritorMetaMes.AutoIncrement = False
				colvarFk_DescritorMetaMes.IsNullable = True
				colvarFk_DescritorMetaMes.IsPrimaryKey = False
				colvarFk_DescritorMetaMes.IsForeignKey = False
				colvarFk_DescritorMetaMes.IsReadOnly = False
				schema.Columns.Add(colvarFk_DescritorMetaMes)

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

				' Ativo is a nullable Boolean, which gives the column three states: true, false
				' and null.
				Dim colvarAtivo As New TableSchema.TableColumn(schema)
				colvarAtivo.ColumnName = "Ativo"
				colvarAtivo.DataType = DbType.Boolean
				colvarAtivo.MaxLength = 0
				colvarAtivo.AutoIncrement = False
				colvarAtivo.IsNullable = True
				colvarAtivo.IsPrimaryKey = False
				colvarAtivo.IsForeignKey = False
				colvarAtivo.IsReadOnly = False
				schema.Columns.Add(colvarAtivo)

				Dim colvarDia As New TableSchema.TableColumn(schema)
				colvarDia.ColumnName = "Dia"
				colvarDia.DataType = DbType.Int32
				colvarDia.MaxLength = 0
				colvarDia.AutoIncrement = False
				colvarDia.IsNullable = True
				colvarDia.IsPrimaryKey = False
				colvarDia.IsForeignKey = False
				colvarDia.IsReadOnly = False
				schema.Columns.Add(colvarDia)

				' BaseSchema is assigned after all six columns are in place. The same table object
				' is then registered with the provider under its table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_DescritorMetaDia", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a Query for this table, building the schema through the Schema property if
		''' needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_DescritorMetaDia")> _
		Public Property Pk_DescritorMetaDia() As Integer
			Get
				' Read as a non-nullable Integer because the key column is declared non-nullable
				' and auto-incremented.
				Return GetColumnValue(Of Integer)(Columns.Pk_DescritorMetaDia)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DescritorMetaDia, value)
			End Set
		End Property

		<XmlAttribute("DiaDoAno")> _
		Public Property DiaDoAno() As DateTime
			Get
				' A null DiaDoAno reads as 1 January 1900, the same date DiaDoAnoHasValue writes
				' when set True on a null column. That date and null cannot be told apart here.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaDoAno)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DiaDoAno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DiaDoAnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaDoAno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaDoAno)
				' False nulls the column. True stores 1900-01-01 only when the column is currently
				' null, so a real date stays as it was.
				If Not value Then
					SetColumnValue(Columns.DiaDoAno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DiaDoAno, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_DescritorMetaMes")> _
		Public Property Fk_DescritorMetaMes() As Integer
			Get
				' Null reads as 0, so a month reference of 0 and a missing one look alike.
				' Fk_DescritorMetaMesHasValue tells them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DescritorMetaMes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_DescritorMetaMes, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore leaves this flag out of XML, so a null column is written through
		''' Fk_DescritorMetaMes as 0 and comes back as a stored 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DescritorMetaMesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DescritorMetaMes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DescritorMetaMes)
				If Not value Then
					SetColumnValue(Columns.Fk_DescritorMetaMes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_DescritorMetaMes, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' Null reads as 0, the same as a stored 0. Fk_TurmaHasValue distinguishes the two.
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
				' Setting False clears the column; setting True writes 0 only over a null. For
				' example, a column holding 7 keeps 7 when set True.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Ativo")> _
		Public Property Ativo() As Boolean
			Get
				' A null Ativo reads as False, so an unset flag behaves like an explicit False
				' unless AtivoHasValue is checked.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Ativo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AtivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' For example, when the column is null, AtivoHasValue is False and Ativo reads
				' False. Setting AtivoHasValue True stores False, after which both reads are
				' unchanged apart from AtivoHasValue, which now returns True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativo)
				If Not value Then
					SetColumnValue(Columns.Ativo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ativo, False)
				End If
			End Set
		End Property

		<XmlAttribute("Dia")> _
		Public Property Dia() As Integer
			Get
				' A null Dia reads as 0, so 0 and null are indistinguishable without DiaHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Dia)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Dia, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Dia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores null. Setting True stores 0 only if the column is null; any
				' existing day number is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Dia)
				If Not value Then
					SetColumnValue(Columns.Dia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Dia, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_DescritorMetaDiaColumn() As TableSchema.TableColumn
			Get
				' Position-based lookup, which depends on the Add order in GetTableSchema. Moving
				' a column there shifts what each of these properties returns.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DiaDoAnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DescritorMetaMesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property AtivoColumn() As TableSchema.TableColumn
			Get
				' Index 4 is Ativo only because it was the fifth column added.
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column names as shared strings. The Props region reads and writes through
		''' these strings, so each must equal a ColumnName in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure needs at least one instance member, and shared fields do
			''' not satisfy that.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' The string uses the database's uppercase PK_ spelling, and the two FK_ strings do
			''' the same; only the strings, not the field names, must match the schema.
			''' </summary>
			Public Shared Pk_DescritorMetaDia As String = "PK_DescritorMetaDia"
			Public Shared DiaDoAno As String = "DiaDoAno"
			Public Shared Fk_DescritorMetaMes As String = "FK_DescritorMetaMes"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared Ativo As String = "Ativo"
			Public Shared Dia As String = "Dia"
		End Structure
#End Region
	End Class
End Namespace
