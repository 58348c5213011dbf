Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosAnoMesActivo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosAnoMesActivo
		Inherits ActiveRecord(Of VencimentosAnoMesActivo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a fresh unsaved row: makes sure the shared table schema exists, applies the class
		''' defaults through InitSetDefaults, then flags the instance as new so a later save inserts
		''' rather than updates.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one skips InitSetDefaults entirely; defaults
		''' are forced only when useDatabaseDefaults is True, so passing False leaves every column
		''' unset before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Single indirection point for defaults, shared by the parameterless and loading
		''' constructors so they apply the same SetDefaults call.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key; defaults are set first, so the loaded row's values
		''' overwrite them.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column; columnName should match a name in the Columns structure,
		''' such as Columns.Mes, since those are the names the schema registers.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before touching column values, so the schema is guaranteed
		''' to exist before GetColumnValue or SetColumnValue run.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor used by CreateQuery and the typed column properties; if no instance has
		''' been constructed yet, it builds the schema on first read instead of returning Nothing.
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
		''' The IsSchemaInitialized guard makes repeated constructor calls cheap: the column list is
		''' built and registered with the "SubSonicProviderPessoal" provider only once.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("VencimentosAnoMesActivo", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of the Add calls below fixes each column's index, which the typed
				' column properties rely on (FK_Escola is 0 through PK_VencimentosAnoMesActivo at
				' 5); reordering these blocks would make those properties return the wrong column.
				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = False
				colvarFk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarAnoCivil As New TableSchema.TableColumn(schema)
				colvarAnoCivil.ColumnName = "AnoCivil"
				colvarAnoCivil.DataType = DbType.Int32
				colvarAnoCivil.MaxLength = 0
				colvarAnoCivil.AutoIncrement = False
				colvarAnoCivil.IsNullable = True
				colvarAnoCivil.IsPrimaryKey = False
				colvarAnoCivil.IsForeignKey = False
				colvarAnoCivil.IsReadOnly = False
				schema.Columns.Add(colvarAnoCivil)

				Dim colvarMes As New TableSchema.TableColumn(schema)
				colvarMes.ColumnName = "Mes"
				colvarMes.DataType = DbType.Int32
				colvarMes.MaxLength = 0
				colvarMes.AutoIncrement = False
				colvarMes.IsNullable = True
				colvarMes.IsPrimaryKey = False
				colvarMes.IsForeignKey = False
				colvarMes.IsReadOnly = False
				schema.Columns.Add(colvarMes)

				Dim colvarFolhaVencimentosUnica As New TableSchema.TableColumn(schema)
				colvarFolhaVencimentosUnica.ColumnName = "FolhaVencimentosUnica"
				colvarFolhaVencimentosUnica.DataType = DbType.Boolean
				colvarFolhaVencimentosUnica.MaxLength = 0
				colvarFolhaVencimentosUnica.AutoIncrement = False
				colvarFolhaVencimentosUnica.IsNullable = True
				colvarFolhaVencimentosUnica.IsPrimaryKey = False
				colvarFolhaVencimentosUnica.IsForeignKey = False
				colvarFolhaVencimentosUnica.IsReadOnly = False
				schema.Columns.Add(colvarFolhaVencimentosUnica)

				Dim colvarActivo As New TableSchema.TableColumn(schema)
				colvarActivo.ColumnName = "Activo"
				colvarActivo.DataType = DbType.Boolean
				colvarActivo.MaxLength = 0
				colvarActivo.AutoIncrement = False
				colvarActivo.IsNullable = True
				colvarActivo.IsPrimaryKey = False
				colvarActivo.IsForeignKey = False
				colvarActivo.IsReadOnly = False
				schema.Columns.Add(colvarActivo)

				' The only column that is non-nullable, auto-incrementing and the primary key, so
				' LoadByKey resolves against this column and the database supplies its value on
				' insert.
				Dim colvarPk_VencimentosAnoMesActivo As New TableSchema.TableColumn(schema)
				colvarPk_VencimentosAnoMesActivo.ColumnName = "PK_VencimentosAnoMesActivo"
				colvarPk_VencimentosAnoMesActivo.DataType = DbType.Int32
				colvarPk_VencimentosAnoMesActivo.MaxLength = 0
				colvarPk_VencimentosAnoMesActivo.AutoIncrement = True
				colvarPk_VencimentosAnoMesActivo.IsNullable = False
				colvarPk_VencimentosAnoMesActivo.IsPrimaryKey = True
				colvarPk_VencimentosAnoMesActivo.IsForeignKey = False
				colvarPk_VencimentosAnoMesActivo.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentosAnoMesActivo)

				' BaseSchema is the shared field the Schema property checks, so assigning it here
				' stops later Schema reads from rebuilding.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentosAnoMesActivo", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' A database NULL comes back as Nothing and is reported as 0, so reading 0 cannot
				' tell "no school" from a stored 0; use Fk_EscolaHasValue to tell them apart.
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
				' Reports True only when the column actually holds a value, even if that value is
				' 0.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to NULL; setting True fills in 0 only when it is
				' currently NULL, so an existing value is never overwritten. For example, with 12
				' stored, assigning True keeps 12.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("AnoCivil")> _
		Public Property AnoCivil() As Integer
			Get
				' Same null handling as Fk_Escola: a NULL year reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoCivil, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoCivilHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' For example, after AnoCivilHasValue = False, AnoCivil reads 0 and
				' AnoCivilHasValue reads False; assigning True then stores an actual 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If Not value Then
					SetColumnValue(Columns.AnoCivil, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoCivil, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Mes")> _
		Public Property Mes() As Integer
			Get
				' A NULL month reads as 0, which no calendar month uses, so 0 here usually means
				' unset; MesHasValue confirms it.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Mes, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Mes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If Not value Then
					SetColumnValue(Columns.Mes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Mes, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FolhaVencimentosUnica")> _
		Public Property FolhaVencimentosUnica() As Boolean
			Get
				' NULL is reported as False, so False is ambiguous between "not single" and "never
				' set" until FolhaVencimentosUnicaHasValue is checked.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.FolhaVencimentosUnica)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.FolhaVencimentosUnica, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FolhaVencimentosUnicaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.FolhaVencimentosUnica) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Turning the flag on stores False only when the column is NULL; an existing True
				' is kept.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.FolhaVencimentosUnica)
				If Not value Then
					SetColumnValue(Columns.FolhaVencimentosUnica, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FolhaVencimentosUnica, False)
				End If
			End Set
		End Property

		<XmlAttribute("Activo")> _
		Public Property Activo() As Boolean
			Get
				' A NULL Activo reads as False, so code filtering on Activo = True treats unset
				' rows as inactive.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Activo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ActivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule as the other HasValue setters: False writes NULL, True writes False
				' only over a NULL.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				If Not value Then
					SetColumnValue(Columns.Activo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activo, False)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_VencimentosAnoMesActivo")> _
		Public Property Pk_VencimentosAnoMesActivo() As Integer
			Get
				' Read without a Nullable wrapper because the schema declares this column
				' non-nullable; it has no HasValue companion.
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentosAnoMesActivo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentosAnoMesActivo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first column added in GetTableSchema; each accessor below returns
		''' the column at its position in that order.
		''' </summary>
		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoCivilColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property MesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property FolhaVencimentosUnicaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ActivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_VencimentosAnoMesActivoColumn() As TableSchema.TableColumn
			Get
				' Index 5 is the key column, the last one added.
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the exact database column names used with GetColumnValue, SetColumnValue and
		''' LoadByParam; note the key names keep the database casing ("FK_", "PK_") while the
		''' properties use "Fk_" and "Pk_".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Gives the structure the instance member Visual Basic requires; the column names are
			''' all Shared fields.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared AnoCivil As String = "AnoCivil"
			Public Shared Mes As String = "Mes"
			Public Shared FolhaVencimentosUnica As String = "FolhaVencimentosUnica"
			Public Shared Activo As String = "Activo"
			Public Shared Pk_VencimentosAnoMesActivo As String = "PK_VencimentosAnoMesActivo"
		End Structure
#End Region
	End Class
End Namespace
