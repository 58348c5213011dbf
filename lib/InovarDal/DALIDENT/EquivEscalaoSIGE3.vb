Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_EquivEscalaoSIGE3 table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EquivEscalaoSIGE3
		Inherits ActiveRecord(Of EquivEscalaoSIGE3)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Blank record for insertion: the schema is registered, defaults are applied, and MarkNew
		''' makes a later save insert a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this never calls SetDefaults; ForceDefaults is
		''' applied only when useDatabaseDefaults is True.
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
		''' Loads an existing D_EquivEscalaoSIGE3 row by its primary key after applying defaults. It
		''' does not mark the record as new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column value; use a name from the Columns structure, such as
		''' Columns.AnoLectivo, so the spelling matches the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor goes through here first, because loading and defaulting both read the
		''' column definitions built by GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor, so CreateQuery and the eleven typed column properties can be used without
		''' constructing an instance.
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
			' Runs the build only while the schema is not yet initialized. Every later call, from
			' any constructor, reuses BaseSchema.
			If Not IsSchemaInitialized Then
				' The table name appears again in the AddSchema call below, and the provider name
				' is used for both lookups; the two must stay in step.
				Dim schema As New TableSchema.Table("D_EquivEscalaoSIGE3", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Column indexes follow this Add order: 0 PK, 1 AnoLectivo, 2 to 5 the four
				' EscalaoNormalSIGE3 string columns, 6 FK_Escola, 7 to 10 the four
				' IDEscalaoNormalSIGE3 integer columns.
				Dim colvarPk_EquivEscalaoSIGE3 As New TableSchema.TableColumn(schema)
				colvarPk_EquivEscalaoSIGE3.ColumnName = "PK_EquivEscalaoSIGE3"
				colvarPk_EquivEscalaoSIGE3.DataType = DbType.Int32
				colvarPk_EquivEscalaoSIGE3.MaxLength = 0
				' Identity primary key: the database supplies the value when a new record is
				' inserted.
				colvarPk_EquivEscalaoSIGE3.AutoIncrement = True
				colvarPk_EquivEscalaoSIGE3.IsNullable = False
				colvarPk_EquivEscalaoSIGE3.IsPrimaryKey = True
				colvarPk_EquivEscalaoSIGE3.IsForeignKey = False
				colvarPk_EquivEscalaoSIGE3.IsReadOnly = False
				schema.Columns.Add(colvarPk_EquivEscalaoSIGE3)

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

				' The first of four nullable string columns. MaxLength is left at 0 here, as on
				' the integer columns, so no length is declared in this schema.
				Dim colvarEscalaoNormalSIGE3 As New TableSchema.TableColumn(schema)
				colvarEscalaoNormalSIGE3.ColumnName = "EscalaoNormalSIGE3"
				colvarEscalaoNormalSIGE3.DataType = DbType.String
				colvarEscalaoNormalSIGE3.MaxLength = 0
				colvarEscalaoNormalSIGE3.AutoIncrement = False
				colvarEscalaoNormalSIGE3.IsNullable = True
				colvarEscalaoNormalSIGE3.IsPrimaryKey = False
				colvarEscalaoNormalSIGE3.IsForeignKey = False
				colvarEscalaoNormalSIGE3.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoNormalSIGE3)

				Dim colvarEscalaoNormalSIGE3_Profissional As New TableSchema.TableColumn(schema)
				colvarEscalaoNormalSIGE3_Profissional.ColumnName = "EscalaoNormalSIGE3_Profissional"
				colvarEscalaoNormalSIGE3_Profissional.DataType = DbType.String
				colvarEscalaoNormalSIGE3_Profissional.MaxLength = 0
				colvarEscalaoNormalSIGE3_Profissional.AutoIncrement = False
				colvarEscalaoNormalSIGE3_Profissional.IsNullable = True
				colvarEscalaoNormalSIGE3_Profissional.IsPrimaryKey = False
				colvarEscalaoNormalSIGE3_Profissional.IsForeignKey = False
				colvarEscalaoNormalSIGE3_Profissional.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoNormalSIGE3_Profissional)

				' Shares the _Recorrente suffix with IDEscalaoNormalSIGE3_Recorrente further down.
				' The two are separate columns, and nothing in this class keeps them in step.
				Dim colvarEscalaoNormalSIGE3_Recorrente As New TableSchema.TableColumn(schema)
				colvarEscalaoNormalSIGE3_Recorrente.ColumnName = "EscalaoNormalSIGE3_Recorrente"
				colvarEscalaoNormalSIGE3_Recorrente.DataType = DbType.String
				colvarEscalaoNormalSIGE3_Recorrente.MaxLength = 0
				colvarEscalaoNormalSIGE3_Recorrente.AutoIncrement = False
				colvarEscalaoNormalSIGE3_Recorrente.IsNullable = True
				colvarEscalaoNormalSIGE3_Recorrente.IsPrimaryKey = False
				colvarEscalaoNormalSIGE3_Recorrente.IsForeignKey = False
				colvarEscalaoNormalSIGE3_Recorrente.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoNormalSIGE3_Recorrente)

				Dim colvarEscalaoNormalSIGE3_Regular As New TableSchema.TableColumn(schema)
				colvarEscalaoNormalSIGE3_Regular.ColumnName = "EscalaoNormalSIGE3_Regular"
				colvarEscalaoNormalSIGE3_Regular.DataType = DbType.String
				colvarEscalaoNormalSIGE3_Regular.MaxLength = 0
				colvarEscalaoNormalSIGE3_Regular.AutoIncrement = False
				colvarEscalaoNormalSIGE3_Regular.IsNullable = True
				colvarEscalaoNormalSIGE3_Regular.IsPrimaryKey = False
				colvarEscalaoNormalSIGE3_Regular.IsForeignKey = False
				colvarEscalaoNormalSIGE3_Regular.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoNormalSIGE3_Regular)

				' The only foreign key in this table, pointing at D_Escola by table name. No
				' navigation property loads the related school.
				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "D_Escola"
				schema.Columns.Add(colvarFk_Escola)

				' The first of four nullable integer columns whose suffixes mirror the string
				' columns above: plain, _Profissional, _Recorrente and _Regular. None of them is
				' marked as a foreign key.
				Dim colvarIDEscalaoNormalSIGE3 As New TableSchema.TableColumn(schema)
				colvarIDEscalaoNormalSIGE3.ColumnName = "IDEscalaoNormalSIGE3"
				colvarIDEscalaoNormalSIGE3.DataType = DbType.Int32
				colvarIDEscalaoNormalSIGE3.MaxLength = 0
				colvarIDEscalaoNormalSIGE3.AutoIncrement = False
				colvarIDEscalaoNormalSIGE3.IsNullable = True
				colvarIDEscalaoNormalSIGE3.IsPrimaryKey = False
				colvarIDEscalaoNormalSIGE3.IsForeignKey = False
				colvarIDEscalaoNormalSIGE3.IsReadOnly = False
				schema.Columns.Add(colvarIDEscalaoNormalSIGE3)

				Dim colvarIDEscalaoNormalSIGE3_Profissional As New TableSchema.TableColumn(schema)
				colvarIDEscalaoNormalSIGE3_Profissional.ColumnName = "IDEscalaoNormalSIGE3_Profissional"
				colvarIDEscalaoNormalSIGE3_Profissional.DataType = DbType.Int32
				colvarIDEscalaoNormalSIGE3_Profissional.MaxLength = 0
				colvarIDEscalaoNormalSIGE3_Profissional.AutoIncrement = False
				colvarIDEscalaoNormalSIGE3_Profissional.IsNullable = True
				colvarIDEscalaoNormalSIGE3_Profissional.IsPrimaryKey = False
				colvarIDEscalaoNormalSIGE3_Profissional.IsForeignKey = False
				colvarIDEscalaoNormalSIGE3_Profissional.IsReadOnly = False
				schema.Columns.Add(colvarIDEscalaoNormalSIGE3_Profissional)

				Dim colvarIDEscalaoNormalSIGE3_Recorrente As New TableSchema.TableColumn(schema)
				colvarIDEscalaoNormalSIGE3_Recorrente.ColumnName = "IDEscalaoNormalSIGE3_Recorrente"
				colvarIDEscalaoNormalSIGE3_Recorrente.DataType = DbType.Int32
				colvarIDEscalaoNormalSIGE3_Recorrente.MaxLength = 0
				colvarIDEscalaoNormalSIGE3_Recorrente.AutoIncrement = False
				colvarIDEscalaoNormalSIGE3_Recorrente.IsNullable = True
				colvarIDEscalaoNormalSIGE3_Recorrente.IsPrimaryKey = False
				colvarIDEscalaoNormalSIGE3_Recorrente.IsForeignKey = False
				colvarIDEscalaoNormalSIGE3_Recorrente.IsReadOnly = False
				schema.Columns.Add(colvarIDEscalaoNormalSIGE3_Recorrente)

				Dim colvarIDEscalaoNormalSIGE3_Regular As New TableSchema.TableColumn(schema)
				colvarIDEscalaoNormalSIGE3_Regular.ColumnName = "IDEscalaoNormalSIGE3_Regular"
				colvarIDEscalaoNormalSIGE3_Regular.DataType = DbType.Int32
				colvarIDEscalaoNormalSIGE3_Regular.MaxLength = 0
				colvarIDEscalaoNormalSIGE3_Regular.AutoIncrement = False
				colvarIDEscalaoNormalSIGE3_Regular.IsNullable = True
				colvarIDEscalaoNormalSIGE3_Regular.IsPrimaryKey = False
				colvarIDEscalaoNormalSIGE3_Regular.IsForeignKey = False
				colvarIDEscalaoNormalSIGE3_Regular.IsReadOnly = False
				schema.Columns.Add(colvarIDEscalaoNormalSIGE3_Regular)

				' Assigning BaseSchema ends the guard for later calls. Registering the schema
				' under the table name makes it available to the provider for queries.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_EquivEscalaoSIGE3", schema)
			End If
		End Sub

		''' <summary>
		''' Query bound to this table's schema; building it goes through Schema, so it triggers the
		''' one-time schema setup if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EquivEscalaoSIGE3")> _
		Public Property Pk_EquivEscalaoSIGE3() As Integer
			Get
				' Read directly as Integer, because the schema declares this column not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_EquivEscalaoSIGE3)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EquivEscalaoSIGE3, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' A NULL in the database reads as 0 here, so a stored year of 0 and no year look
				' the same; AnoLectivoHasValue separates them.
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
				' True only when the stored value is not NULL. A stored 0 still counts as having a
				' value.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores NULL. Setting True fills in 0 only when the column is NULL,
				' so an existing AnoLectivo such as 2014 is kept unchanged.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("EscalaoNormalSIGE3")> _
		Public Property EscalaoNormalSIGE3() As String
			Get
				' String columns pass the stored value straight through, with no null-to-default
				' mapping and no HasValue companion, unlike the integer columns.
				Return GetColumnValue(Of String)(Columns.EscalaoNormalSIGE3)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EscalaoNormalSIGE3, value)
			End Set
		End Property

		<XmlAttribute("EscalaoNormalSIGE3_Profissional")> _
		Public Property EscalaoNormalSIGE3_Profissional() As String
			Get
				' Same pass-through as EscalaoNormalSIGE3, bound to the _Profissional string
				' column at index 3.
				Return GetColumnValue(Of String)(Columns.EscalaoNormalSIGE3_Profissional)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EscalaoNormalSIGE3_Profissional, value)
			End Set
		End Property

		<XmlAttribute("EscalaoNormalSIGE3_Recorrente")> _
		Public Property EscalaoNormalSIGE3_Recorrente() As String
			Get
				' Pass-through accessor for the _Recorrente string column at index 4.
				Return GetColumnValue(Of String)(Columns.EscalaoNormalSIGE3_Recorrente)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EscalaoNormalSIGE3_Recorrente, value)
			End Set
		End Property

		<XmlAttribute("EscalaoNormalSIGE3_Regular")> _
		Public Property EscalaoNormalSIGE3_Regular() As String
			Get
				' Pass-through accessor for the _Regular string column at index 5.
				Return GetColumnValue(Of String)(Columns.EscalaoNormalSIGE3_Regular)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EscalaoNormalSIGE3_Regular, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' A NULL school key reads as 0. Check Fk_EscolaHasValue before treating 0 as a
				' real key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 0 only if the key is currently NULL, so turning
				' it on never overwrites an existing school key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("IDEscalaoNormalSIGE3")> _
		Public Property IDEscalaoNormalSIGE3() As Integer
			Get
				' NULL maps to 0. The XML attribute therefore carries 0 for a NULL column, and the
				' HasValue flag is excluded from XML, so deserializing writes 0 back rather than
				' NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscalaoNormalSIGE3)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDEscalaoNormalSIGE3, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IDEscalaoNormalSIGE3HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscalaoNormalSIGE3) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Example: a NULL column with this set to True becomes 0; a column holding 7 with
				' this set to True stays 7; setting it to False gives NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscalaoNormalSIGE3)
				If Not value Then
					SetColumnValue(Columns.IDEscalaoNormalSIGE3, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDEscalaoNormalSIGE3, 0)
				End If
			End Set
		End Property

		<XmlAttribute("IDEscalaoNormalSIGE3_Profissional")> _
		Public Property IDEscalaoNormalSIGE3_Profissional() As Integer
			Get
				' Same NULL-to-0 mapping as the other nullable integers, bound to the
				' _Profissional integer column at index 8.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscalaoNormalSIGE3_Profissional)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDEscalaoNormalSIGE3_Profissional, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IDEscalaoNormalSIGE3_ProfissionalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscalaoNormalSIGE3_Profissional) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Clears the column to NULL on False; on True it fills in 0 only where the column
				' is NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscalaoNormalSIGE3_Profissional)
				If Not value Then
					SetColumnValue(Columns.IDEscalaoNormalSIGE3_Profissional, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDEscalaoNormalSIGE3_Profissional, 0)
				End If
			End Set
		End Property

		<XmlAttribute("IDEscalaoNormalSIGE3_Recorrente")> _
		Public Property IDEscalaoNormalSIGE3_Recorrente() As Integer
			Get
				' NULL-to-0 mapping for the _Recorrente integer column at index 9.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscalaoNormalSIGE3_Recorrente)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDEscalaoNormalSIGE3_Recorrente, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IDEscalaoNormalSIGE3_RecorrenteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscalaoNormalSIGE3_Recorrente) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same set semantics as the other HasValue setters: False clears, and True
				' supplies 0 only for a NULL column.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscalaoNormalSIGE3_Recorrente)
				If Not value Then
					SetColumnValue(Columns.IDEscalaoNormalSIGE3_Recorrente, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDEscalaoNormalSIGE3_Recorrente, 0)
				End If
			End Set
		End Property

		<XmlAttribute("IDEscalaoNormalSIGE3_Regular")> _
		Public Property IDEscalaoNormalSIGE3_Regular() As Integer
			Get
				' NULL-to-0 mapping for the _Regular integer column at index 10, the last one
				' added in GetTableSchema.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscalaoNormalSIGE3_Regular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDEscalaoNormalSIGE3_Regular, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IDEscalaoNormalSIGE3_RegularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscalaoNormalSIGE3_Regular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Leaves a non-NULL value untouched when set to True, and stores NULL when set to
				' False.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscalaoNormalSIGE3_Regular)
				If Not value Then
					SetColumnValue(Columns.IDEscalaoNormalSIGE3_Regular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDEscalaoNormalSIGE3_Regular, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Returns columns by position, so indexes 0 to 10 here must match the Add order in
		''' GetTableSchema. Inserting a column there shifts every later index.
		''' </summary>
		Public Shared ReadOnly Property Pk_EquivEscalaoSIGE3Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property EscalaoNormalSIGE3Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property EscalaoNormalSIGE3_ProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property EscalaoNormalSIGE3_RecorrenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property EscalaoNormalSIGE3_RegularColumn() As TableSchema.TableColumn
			Get
				' Index 5 is the last string column, EscalaoNormalSIGE3_Regular; index 6, the next
				' property, is FK_Escola.
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property IDEscalaoNormalSIGE3Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property IDEscalaoNormalSIGE3_ProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property IDEscalaoNormalSIGE3_RecorrenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property IDEscalaoNormalSIGE3_RegularColumn() As TableSchema.TableColumn
			Get
				' Index 10 is the last column; the schema has eleven, so no higher index is valid.
				Return Schema.Columns(10)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Name strings used by every property accessor. Each must equal the ColumnName given in
		''' GetTableSchema: for example, Pk_EquivEscalaoSIGE3 maps to "PK_EquivEscalaoSIGE3". The
		''' field x only satisfies the Visual Basic rule that a structure declares an instance
		''' member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_EquivEscalaoSIGE3 As String = "PK_EquivEscalaoSIGE3"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared EscalaoNormalSIGE3 As String = "EscalaoNormalSIGE3"
			Public Shared EscalaoNormalSIGE3_Profissional As String = "EscalaoNormalSIGE3_Profissional"
			Public Shared EscalaoNormalSIGE3_Recorrente As String = "EscalaoNormalSIGE3_Recorrente"
			Public Shared EscalaoNormalSIGE3_Regular As String = "EscalaoNormalSIGE3_Regular"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared IDEscalaoNormalSIGE3 As String = "IDEscalaoNormalSIGE3"
			Public Shared IDEscalaoNormalSIGE3_Profissional As String = "IDEscalaoNormalSIGE3_Profissional"
			Public Shared IDEscalaoNormalSIGE3_Recorrente As String = "IDEscalaoNormalSIGE3_Recorrente"
			Public Shared IDEscalaoNormalSIGE3_Regular As String = "IDEscalaoNormalSIGE3_Regular"
		End Structure
#End Region
	End Class
End Namespace
