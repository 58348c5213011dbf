Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_EscolasAgrupamento table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EscolasAgrupamento
		Inherits ActiveRecord(Of EscolasAgrupamento)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds or reuses the shared schema, applies SetDefaults, and marks the record new, so
		''' saving it inserts a fresh row into D_EscolasAgrupamento.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is True, ForceDefaults fills the columns from the database
		''' defaults. When it is False, no defaults are applied at all, because InitSetDefaults is
		''' skipped. The record is marked new either way.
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
		''' Fetches the row whose PK_EscolaAgrupamento equals keyID. The schema must be in place
		''' first, which is why SetSQLProps runs before LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. Pass a name from Columns, such as Columns.Fk_Escola, whose
		''' value is "FK_Escola", because the string must match the database column.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' This is the shared entry point to GetTableSchema, used by every constructor and by the
		''' Schema property.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' If no schema has been built yet, one is built on demand, so static members such
				' as the typed columns and CreateQuery work without an instance.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The guard makes the column list build once per type. Repeated constructor calls fall
			' through to the schema already built.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_EscolasAgrupamento", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The eight Add calls below fix the positions 0 to 7 that the typed column
				' properties index into. Adding a column anywhere but the end renumbers the ones
				' after it.
				Dim colvarPk_EscolaAgrupamento As New TableSchema.TableColumn(schema)
				colvarPk_EscolaAgrupamento.ColumnName = "PK_EscolaAgrupamento"
				colvarPk_EscolaAgrupamento.DataType = DbType.Int32
				colvarPk_EscolaAgrupamento.MaxLength = 0
				' The database assigns this key on insert, so a new record only carries a
				' meaningful value after Save.
				colvarPk_EscolaAgrupamento.AutoIncrement = True
				colvarPk_EscolaAgrupamento.IsNullable = False
				colvarPk_EscolaAgrupamento.IsPrimaryKey = True
				colvarPk_EscolaAgrupamento.IsForeignKey = False
				colvarPk_EscolaAgrupamento.IsReadOnly = False
				schema.Columns.Add(colvarPk_EscolaAgrupamento)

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

				Dim colvarFk_EscolaSede As New TableSchema.TableColumn(schema)
				colvarFk_EscolaSede.ColumnName = "FK_EscolaSede"
				colvarFk_EscolaSede.DataType = DbType.Int32
				colvarFk_EscolaSede.MaxLength = 0
				colvarFk_EscolaSede.AutoIncrement = False
				colvarFk_EscolaSede.IsNullable = True
				colvarFk_EscolaSede.IsPrimaryKey = False
				colvarFk_EscolaSede.IsForeignKey = False
				colvarFk_EscolaSede.IsReadOnly = False
				schema.Columns.Add(colvarFk_EscolaSede)

				Dim colvarNomeEscola As New TableSchema.TableColumn(schema)
				colvarNomeEscola.ColumnName = "NomeEscola"
				colvarNomeEscola.DataType = DbType.String
				' NomeEscola allows up to 255 characters, while the code columns below allow 50.
				colvarNomeEscola.MaxLength = 255
				colvarNomeEscola.AutoIncrement = False
				colvarNomeEscola.IsNullable = True
				colvarNomeEscola.IsPrimaryKey = False
				colvarNomeEscola.IsForeignKey = False
				colvarNomeEscola.IsReadOnly = False
				schema.Columns.Add(colvarNomeEscola)

				Dim colvarActiva As New TableSchema.TableColumn(schema)
				colvarActiva.ColumnName = "Activa"
				' Activa is the only Boolean column. Its nullability is handled by the Activa and
				' ActivaHasValue pair below.
				colvarActiva.DataType = DbType.Boolean
				colvarActiva.MaxLength = 0
				colvarActiva.AutoIncrement = False
				colvarActiva.IsNullable = True
				colvarActiva.IsPrimaryKey = False
				colvarActiva.IsForeignKey = False
				colvarActiva.IsReadOnly = False
				schema.Columns.Add(colvarActiva)

				Dim colvarCodigoEscola As New TableSchema.TableColumn(schema)
				colvarCodigoEscola.ColumnName = "CodigoEscola"
				colvarCodigoEscola.DataType = DbType.String
				colvarCodigoEscola.MaxLength = 50
				colvarCodigoEscola.AutoIncrement = False
				colvarCodigoEscola.IsNullable = True
				colvarCodigoEscola.IsPrimaryKey = False
				colvarCodigoEscola.IsForeignKey = False
				colvarCodigoEscola.IsReadOnly = False
				schema.Columns.Add(colvarCodigoEscola)

				Dim colvarCodigoEscolaMISI As New TableSchema.TableColumn(schema)
				colvarCodigoEscolaMISI.ColumnName = "CodigoEscolaMISI"
				colvarCodigoEscolaMISI.DataType = DbType.String
				colvarCodigoEscolaMISI.MaxLength = 50
				colvarCodigoEscolaMISI.AutoIncrement = False
				colvarCodigoEscolaMISI.IsNullable = True
				colvarCodigoEscolaMISI.IsPrimaryKey = False
				colvarCodigoEscolaMISI.IsForeignKey = False
				colvarCodigoEscolaMISI.IsReadOnly = False
				schema.Columns.Add(colvarCodigoEscolaMISI)

				Dim colvarNumMinutosUmTempoLectivo_Unused As New TableSchema.TableColumn(schema)
				colvarNumMinutosUmTempoLectivo_Unused.ColumnName = "NumMinutosUmTempoLectivo_Unused"
				colvarNumMinutosUmTempoLectivo_Unused.DataType = DbType.Int32
				colvarNumMinutosUmTempoLectivo_Unused.MaxLength = 0
				colvarNumMinutosUmTempoLectivo_Unused.AutoIncrement = False
				colvarNumMinutosUmTempoLectivo_Unused.IsNullable = True
				colvarNumMinutosUmTempoLectivo_Unused.IsPrimaryKey = False
				colvarNumMinutosUmTempoLectivo_Unused.IsForeignKey = False
				colvarNumMinutosUmTempoLectivo_Unused.IsReadOnly = False
				schema.Columns.Add(colvarNumMinutosUmTempoLectivo_Unused)

				' Storing the schema in BaseSchema and registering it under "D_EscolasAgrupamento"
				' with the SubSonicProviderIdentificacao provider lets queries and loads resolve
				' the table through that provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_EscolasAgrupamento", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			' Going through Schema instead of BaseSchema means the schema gets built if this is
			' the first use of the type.
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EscolaAgrupamento")> _
		Public Property Pk_EscolaAgrupamento() As Integer
			Get
				' The primary key is read as a non-nullable Integer, since the column is declared
				' not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_EscolaAgrupamento)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EscolaAgrupamento, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' A null FK_Escola reads as 0, which hides the difference between no school and a
				' stored 0. Fk_EscolaHasValue exposes that difference.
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
				' Setting False clears the column to null. Setting True fills in 0 only if the
				' column is currently null, so an existing value such as 12 is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_EscolaSede")> _
		Public Property Fk_EscolaSede() As Integer
			Get
				' Follows the same null-to-0 rule as Fk_Escola. Check Fk_EscolaSedeHasValue before
				' trusting a 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaSede)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EscolaSede, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EscolaSedeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaSede) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes 0 only over a null and otherwise leaves the
				' stored value unchanged.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaSede)
				If Not value Then
					SetColumnValue(Columns.Fk_EscolaSede, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EscolaSede, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NomeEscola")> _
		Public Property NomeEscola() As String
			Get
				' String columns need no null mapping, because a database null comes back as
				' Nothing.
				Return GetColumnValue(Of String)(Columns.NomeEscola)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeEscola, value)
			End Set
		End Property

		<XmlAttribute("Activa")> _
		Public Property Activa() As Boolean
			Get
				' A null Activa reads as False, so False from this getter may mean either a stored
				' False or no value. ActivaHasValue separates the two.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activa)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Activa, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ActivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Activa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores null, not the Boolean False. Setting True on a null column
				' stores False, not True. It only makes the column non-null and leaves its meaning
				' for the Activa setter to decide.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activa)
				If Not value Then
					SetColumnValue(Columns.Activa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activa, False)
				End If
			End Set
		End Property

		<XmlAttribute("CodigoEscola")> _
		Public Property CodigoEscola() As String
			Get
				' Both code columns are plain strings of up to 50 characters, read and written
				' without conversion.
				Return GetColumnValue(Of String)(Columns.CodigoEscola)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoEscola, value)
			End Set
		End Property

		<XmlAttribute("CodigoEscolaMISI")> _
		Public Property CodigoEscolaMISI() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoEscolaMISI)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoEscolaMISI, value)
			End Set
		End Property

		<XmlAttribute("NumMinutosUmTempoLectivo_Unused")> _
		Public Property NumMinutosUmTempoLectivo_Unused() As Integer
			Get
				' A null reads back as 0, just like the other nullable integer columns in this
				' class.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumMinutosUmTempoLectivo_Unused)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumMinutosUmTempoLectivo_Unused, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumMinutosUmTempoLectivo_UnusedHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumMinutosUmTempoLectivo_Unused) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to null. True writes 0 only when the column is null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumMinutosUmTempoLectivo_Unused)
				If Not value Then
					SetColumnValue(Columns.NumMinutosUmTempoLectivo_Unused, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumMinutosUmTempoLectivo_Unused, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_EscolaAgrupamentoColumn() As TableSchema.TableColumn
			Get
				' Index 0 corresponds to the first column added, PK_EscolaAgrupamento. Each index
				' that follows relies on the Add order in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaSedeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NomeEscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is Activa, the fifth column added.
		''' </summary>
		Public Shared ReadOnly Property ActivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoEscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoEscolaMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property NumMinutosUmTempoLectivo_UnusedColumn() As TableSchema.TableColumn
			Get
				' Index 7 is the eighth and last column added, NumMinutosUmTempoLectivo_Unused.
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a structure to declare at least one instance member, and all
			''' other fields here are Shared, so this field keeps Columns valid.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Each string holds the database spelling of a column name and is the key used by
			''' GetColumnValue, SetColumnValue and LoadByParam.
			''' </summary>
			Public Shared Pk_EscolaAgrupamento As String = "PK_EscolaAgrupamento"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_EscolaSede As String = "FK_EscolaSede"
			Public Shared NomeEscola As String = "NomeEscola"
			Public Shared Activa As String = "Activa"
			Public Shared CodigoEscola As String = "CodigoEscola"
			Public Shared CodigoEscolaMISI As String = "CodigoEscolaMISI"
			Public Shared NumMinutosUmTempoLectivo_Unused As String = "NumMinutosUmTempoLectivo_Unused"
		End Structure
#End Region
	End Class
End Namespace
