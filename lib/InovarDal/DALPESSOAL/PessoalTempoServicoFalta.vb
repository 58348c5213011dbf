Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the PessoalTempoServicoFaltas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PessoalTempoServicoFalta
		Inherits ActiveRecord(Of PessoalTempoServicoFalta)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a fresh, unsaved record. The schema is built first so that SetDefaults and any
		''' later column access can find the table definition. MarkNew then flags the record as new,
		''' so saving it inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. With True it
		''' calls ForceDefaults instead, and with False it calls neither, so the nullable properties
		''' read back their fallbacks until they are assigned.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the constructors a single shared entry point for SetDefaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key, Pk_PessoalTempoServicoFaltas. There is no
		''' MarkNew call here, unlike the two constructors that create fresh records.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be one of the Columns names, for example Columns.Fk_Falta, because
		''' those strings match the ColumnName values registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before anything else. Because it is Shared, the schema it
		''' builds is common to all instances rather than built per object.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' This lazy accessor is what CreateQuery and every typed column property go through, so
		''' they all work before any instance has been constructed.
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
		''' The IsSchemaInitialized guard means the column definitions are built and registered only
		''' while that flag is unset. This keeps the call cheap on every constructor after the
		''' first.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named SubSonicProviderPessoal. The same name
				' is used when the schema is registered at the end, and the two must stay equal.
				Dim schema As New TableSchema.Table("PessoalTempoServicoFaltas", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order, and the typed column properties further down
				' fetch them by that position. FK_Falta is added first, so it is index 0.
				' Inserting, removing or reordering any Add call shifts every later index.
				Dim colvarFk_Falta As New TableSchema.TableColumn(schema)
				colvarFk_Falta.ColumnName = "FK_Falta"
				colvarFk_Falta.DataType = DbType.Int32
				colvarFk_Falta.MaxLength = 0
				colvarFk_Falta.AutoIncrement = False
				colvarFk_Falta.IsNullable = True
				colvarFk_Falta.IsPrimaryKey = False
				' Although both FK columns hold keys by name, the schema flags neither as a
				' foreign key and lets both be NULL. Their null state is exposed only through the
				' HasValue properties.
				colvarFk_Falta.IsForeignKey = False
				colvarFk_Falta.IsReadOnly = False
				schema.Columns.Add(colvarFk_Falta)

				Dim colvarFk_PessoalTempoServico As New TableSchema.TableColumn(schema)
				colvarFk_PessoalTempoServico.ColumnName = "FK_PessoalTempoServico"
				colvarFk_PessoalTempoServico.DataType = DbType.Int32
				colvarFk_PessoalTempoServico.MaxLength = 0
				colvarFk_PessoalTempoServico.AutoIncrement = False
				colvarFk_PessoalTempoServico.IsNullable = True
				colvarFk_PessoalTempoServico.IsPrimaryKey = False
				colvarFk_PessoalTempoServico.IsForeignKey = False
				colvarFk_PessoalTempoServico.IsReadOnly = False
				schema.Columns.Add(colvarFk_PessoalTempoServico)

				Dim colvarDias As New TableSchema.TableColumn(schema)
				colvarDias.ColumnName = "Dias"
				colvarDias.DataType = DbType.Int32
				colvarDias.MaxLength = 0
				colvarDias.AutoIncrement = False
				colvarDias.IsNullable = True
				colvarDias.IsPrimaryKey = False
				colvarDias.IsForeignKey = False
				colvarDias.IsReadOnly = False
				schema.Columns.Add(colvarDias)

				Dim colvarTempos As New TableSchema.TableColumn(schema)
				colvarTempos.ColumnName = "Tempos"
				colvarTempos.DataType = DbType.Int32
				colvarTempos.MaxLength = 0
				colvarTempos.AutoIncrement = False
				colvarTempos.IsNullable = True
				colvarTempos.IsPrimaryKey = False
				colvarTempos.IsForeignKey = False
				colvarTempos.IsReadOnly = False
				schema.Columns.Add(colvarTempos)

				Dim colvarDescontarDias As New TableSchema.TableColumn(schema)
				colvarDescontarDias.ColumnName = "DescontarDias"
				colvarDescontarDias.DataType = DbType.Int32
				colvarDescontarDias.MaxLength = 0
				colvarDescontarDias.AutoIncrement = False
				colvarDescontarDias.IsNullable = True
				colvarDescontarDias.IsPrimaryKey = False
				colvarDescontarDias.IsForeignKey = False
				colvarDescontarDias.IsReadOnly = False
				schema.Columns.Add(colvarDescontarDias)

				' This is the only column flagged as primary key. It is auto-increment and
				' non-nullable, which is why its property reads a plain Integer rather than a
				' Nullable.
				Dim colvarPk_PessoalTempoServicoFaltas As New TableSchema.TableColumn(schema)
				colvarPk_PessoalTempoServicoFaltas.ColumnName = "PK_PessoalTempoServicoFaltas"
				colvarPk_PessoalTempoServicoFaltas.DataType = DbType.Int32
				colvarPk_PessoalTempoServicoFaltas.MaxLength = 0
				colvarPk_PessoalTempoServicoFaltas.AutoIncrement = True
				colvarPk_PessoalTempoServicoFaltas.IsNullable = False
				colvarPk_PessoalTempoServicoFaltas.IsPrimaryKey = True
				colvarPk_PessoalTempoServicoFaltas.IsForeignKey = False
				colvarPk_PessoalTempoServicoFaltas.IsReadOnly = False
				schema.Columns.Add(colvarPk_PessoalTempoServicoFaltas)

				Dim colvarDescontarTempos As New TableSchema.TableColumn(schema)
				colvarDescontarTempos.ColumnName = "DescontarTempos"
				' DescontarTempos is the only Double column; every other numeric column is Int32.
				' Its property and HasValue pair therefore use Nullable(Of Double).
				colvarDescontarTempos.DataType = DbType.Double
				colvarDescontarTempos.MaxLength = 0
				colvarDescontarTempos.AutoIncrement = False
				colvarDescontarTempos.IsNullable = True
				colvarDescontarTempos.IsPrimaryKey = False
				colvarDescontarTempos.IsForeignKey = False
				colvarDescontarTempos.IsReadOnly = False
				schema.Columns.Add(colvarDescontarTempos)

				Dim colvarCreatedBy As New TableSchema.TableColumn(schema)
				colvarCreatedBy.ColumnName = "CreatedBy"
				colvarCreatedBy.DataType = DbType.String
				colvarCreatedBy.MaxLength = 0
				colvarCreatedBy.AutoIncrement = False
				colvarCreatedBy.IsNullable = True
				colvarCreatedBy.IsPrimaryKey = False
				colvarCreatedBy.IsForeignKey = False
				colvarCreatedBy.IsReadOnly = False
				schema.Columns.Add(colvarCreatedBy)

				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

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

				' Schema returns the table once BaseSchema is non-null, so after this assignment
				' the lazy accessor stops calling SetSQLProps.
				BaseSchema = schema
				' Registers the schema with the provider under the table name, using the same
				' provider name the table was created with.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("PessoalTempoServicoFaltas", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema rather than BaseSchema, so the table definition is built on demand
		''' even if no record has been constructed yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Fk_Falta")> _
		Public Property Fk_Falta() As Integer
			Get
				' A NULL and a stored 0 both read as 0. For example, a row with FK_Falta NULL
				' gives Fk_Falta = 0 and Fk_FaltaHasValue = False, so check the HasValue property
				' wherever the difference matters.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Falta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' The setter always stores a non-null value, so assigning 0 makes Fk_FaltaHasValue
				' True. Only setting Fk_FaltaHasValue to False writes NULL back.
				SetColumnValue(Columns.Fk_Falta, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML serialization. A NULL column is therefore written
		''' as its fallback attribute value (0 here), and the null state does not round-trip.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Falta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to NULL. Setting True writes 0 only when the
				' column is currently NULL, so an existing value survives: with Fk_Falta = 5,
				' assigning True leaves 5. In the NULL case the getter returned 0 before and still
				' returns 0; only HasValue changes.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Falta)
				If Not value Then
					SetColumnValue(Columns.Fk_Falta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Falta, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_PessoalTempoServico")> _
		Public Property Fk_PessoalTempoServico() As Integer
			Get
				' Same rule as Fk_Falta: a missing FK_PessoalTempoServico reads as 0, which cannot
				' be told apart from a stored 0 without Fk_PessoalTempoServicoHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalTempoServico)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_PessoalTempoServico, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_PessoalTempoServicoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalTempoServico) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read before deciding, so assigning True to a column already
				' holding, say, 12 keeps 12 instead of resetting it to 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalTempoServico)
				If Not value Then
					SetColumnValue(Columns.Fk_PessoalTempoServico, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_PessoalTempoServico, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Dias")> _
		Public Property Dias() As Integer
			Get
				' A NULL Dias reads as 0 here, so totals summed from this getter treat missing
				' values as zero days.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Dias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Dias, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DiasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Dias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Dias)
				If Not value Then
					SetColumnValue(Columns.Dias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Dias, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Tempos")> _
		Public Property Tempos() As Integer
			Get
				' The same null-to-0 fallback applies to Tempos.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tempos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Tempos, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TemposHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Tempos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tempos)
				If Not value Then
					SetColumnValue(Columns.Tempos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Tempos, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DescontarDias")> _
		Public Property DescontarDias() As Integer
			Get
				' DescontarDias also falls back to 0 when NULL, so a sum over records counts a
				' NULL row the same as one storing 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DescontarDias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.DescontarDias, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DescontarDiasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.DescontarDias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DescontarDias)
				If Not value Then
					SetColumnValue(Columns.DescontarDias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DescontarDias, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_PessoalTempoServicoFaltas")> _
		Public Property Pk_PessoalTempoServicoFaltas() As Integer
			Get
				' Reads a plain Integer with no NULL fallback, matching the schema's non-nullable
				' key column.
				Return GetColumnValue(Of Integer)(Columns.Pk_PessoalTempoServicoFaltas)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PessoalTempoServicoFaltas, value)
			End Set
		End Property

		<XmlAttribute("DescontarTempos")> _
		Public Property DescontarTempos() As Double
			Get
				' When NULL, returns the Integer literal 0, widened to the Double 0.0.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontarTempos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DescontarTempos, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DescontarTemposHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DescontarTempos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontarTempos)
				If Not value Then
					SetColumnValue(Columns.DescontarTempos, Nothing)
				ElseIf columnValue Is Nothing Then
					' Turning the flag on for a NULL column stores 0 as a Double, matching the
					' getter's fallback.
					SetColumnValue(Columns.DescontarTempos, 0)
				End If
			End Set
		End Property

		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				' The string columns have neither a fallback nor a HasValue pair, so the value
				' comes back exactly as GetColumnValue(Of String) returns it.
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property

		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					' A NULL CreatedOn reads as New DateTime(1900, 1, 1), not DateTime.MinValue. A
					' row that actually stores that date can be told apart only through
					' CreatedOnHasValue.
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					' Writes the same fixed date the getter uses as its fallback, so switching the
					' flag on changes what is stored but not what CreatedOn returns.
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					' ModifiedOn uses the same fixed-date fallback as CreatedOn.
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
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					' As with CreatedOn, the fallback date is written only when the column is
					' NULL, and an existing date is kept.
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first Add call in GetTableSchema. Each typed column property below
		''' depends on that order, not on the column name.
		''' </summary>
		Public Shared ReadOnly Property Fk_FaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalTempoServicoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property TemposColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DescontarDiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_PessoalTempoServicoFaltasColumn() As TableSchema.TableColumn
			Get
				' Index 5 is the primary key because it is the sixth column added, after the five
				' nullable columns before it.
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' DescontarTempos is added after the key, so it sits at index 6.
		''' </summary>
		Public Shared ReadOnly Property DescontarTemposColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				' Index 10 is the last of the eleven columns added in GetTableSchema.
				Return Schema.Columns(10)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These are the names every property accessor passes to GetColumnValue and SetColumnValue.
		''' Each must match a ColumnName set in GetTableSchema exactly. For example,
		''' Columns.Fk_Falta holds FK_Falta with an upper-case prefix, even though the field itself
		''' is spelled Fk_Falta.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' This is the structure's only instance member; Visual Basic requires a structure to
			''' declare at least one instance variable or event.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_Falta As String = "FK_Falta"
			Public Shared Fk_PessoalTempoServico As String = "FK_PessoalTempoServico"
			Public Shared Dias As String = "Dias"
			Public Shared Tempos As String = "Tempos"
			Public Shared DescontarDias As String = "DescontarDias"
			''' <summary>
			''' The key's column name also uses the upper-case PK prefix, unlike the property and
			''' field names.
			''' </summary>
			Public Shared Pk_PessoalTempoServicoFaltas As String = "PK_PessoalTempoServicoFaltas"
			Public Shared DescontarTempos As String = "DescontarTempos"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
		End Structure
#End Region
	End Class
End Namespace
