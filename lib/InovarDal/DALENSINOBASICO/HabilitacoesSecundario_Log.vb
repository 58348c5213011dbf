Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_HabilitacoesSecundario_Log table.
	''' </summary>
	<Serializable()> _
	Public Partial Class HabilitacoesSecundario_Log
		Inherits ActiveRecord(Of HabilitacoesSecundario_Log)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record. The shared schema is built or reused first, SetDefaults then
		''' fills column defaults, and MarkNew flags the object so a later save inserts a row
		''' instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing True applies ForceDefaults in place of SetDefaults, and passing False makes
		''' neither default call; in both cases the record is marked new.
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
		''' Loads an existing row through LoadByKey, with keyID matched against
		''' PK_HabilitacoesSecundario_Log, the only column flagged IsPrimaryKey. Unlike the
		''' new-record constructors it does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column. Pass a name from the Columns structure so it matches a ColumnName
		''' registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first so the schema exists before defaults or loaded values
		''' are applied against it.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' When BaseSchema is still Nothing this runs the schema build, so shared callers such as
		''' CreateQuery and the typed column properties work before any instance is constructed.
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
		''' The build runs only while IsSchemaInitialized is False. The Typed Columns region reads
		''' columns by index in the order they are added here (0 is the key, 4 is DataHora), so
		''' adding or reordering a column means renumbering those accessors.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' This provider name must match the one used in the AddSchema call at the end;
				' otherwise the table is built against one provider and registered with another.
				Dim schema As New TableSchema.Table("D_HabilitacoesSecundario_Log", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_HabilitacoesSecundario_Log As New TableSchema.TableColumn(schema)
				colvarPk_HabilitacoesSecundario_Log.ColumnName = "PK_HabilitacoesSecundario_Log"
				colvarPk_HabilitacoesSecundario_Log.DataType = DbType.Int32
				colvarPk_HabilitacoesSecundario_Log.MaxLength = 0
				' The key is auto-incremented and non-nullable, which is why its property reads a
				' plain Integer and has no HasValue companion.
				colvarPk_HabilitacoesSecundario_Log.AutoIncrement = True
				colvarPk_HabilitacoesSecundario_Log.IsNullable = False
				colvarPk_HabilitacoesSecundario_Log.IsPrimaryKey = True
				colvarPk_HabilitacoesSecundario_Log.IsForeignKey = False
				colvarPk_HabilitacoesSecundario_Log.IsReadOnly = False
				schema.Columns.Add(colvarPk_HabilitacoesSecundario_Log)

				Dim colvarFk_HabilitacoesSecundario As New TableSchema.TableColumn(schema)
				colvarFk_HabilitacoesSecundario.ColumnName = "FK_HabilitacoesSecundario"
				colvarFk_HabilitacoesSecundario.DataType = DbType.Int32
				colvarFk_HabilitacoesSecundario.MaxLength = 0
				colvarFk_HabilitacoesSecundario.AutoIncrement = False
				colvarFk_HabilitacoesSecundario.IsNullable = True
				colvarFk_HabilitacoesSecundario.IsPrimaryKey = False
				' This column is declared with IsForeignKey False despite its name, so the schema
				' records no relation for it.
				colvarFk_HabilitacoesSecundario.IsForeignKey = False
				colvarFk_HabilitacoesSecundario.IsReadOnly = False
				schema.Columns.Add(colvarFk_HabilitacoesSecundario)

				Dim colvarValorActualTransita10Ano As New TableSchema.TableColumn(schema)
				colvarValorActualTransita10Ano.ColumnName = "ValorActualTransita10Ano"
				colvarValorActualTransita10Ano.DataType = DbType.Decimal
				colvarValorActualTransita10Ano.MaxLength = 0
				colvarValorActualTransita10Ano.AutoIncrement = False
				colvarValorActualTransita10Ano.IsNullable = True
				colvarValorActualTransita10Ano.IsPrimaryKey = False
				colvarValorActualTransita10Ano.IsForeignKey = False
				colvarValorActualTransita10Ano.IsReadOnly = False
				schema.Columns.Add(colvarValorActualTransita10Ano)

				Dim colvarValorActualTransita11Ano As New TableSchema.TableColumn(schema)
				colvarValorActualTransita11Ano.ColumnName = "ValorActualTransita11Ano"
				colvarValorActualTransita11Ano.DataType = DbType.Decimal
				colvarValorActualTransita11Ano.MaxLength = 0
				colvarValorActualTransita11Ano.AutoIncrement = False
				colvarValorActualTransita11Ano.IsNullable = True
				colvarValorActualTransita11Ano.IsPrimaryKey = False
				colvarValorActualTransita11Ano.IsForeignKey = False
				colvarValorActualTransita11Ano.IsReadOnly = False
				schema.Columns.Add(colvarValorActualTransita11Ano)

				Dim colvarDataHora As New TableSchema.TableColumn(schema)
				colvarDataHora.ColumnName = "DataHora"
				colvarDataHora.DataType = DbType.DateTime
				colvarDataHora.MaxLength = 0
				colvarDataHora.AutoIncrement = False
				colvarDataHora.IsNullable = True
				colvarDataHora.IsPrimaryKey = False
				colvarDataHora.IsForeignKey = False
				colvarDataHora.IsReadOnly = False
				schema.Columns.Add(colvarDataHora)

				' Assigning BaseSchema lets the Schema property skip the rebuild on later calls.
				' AddSchema then registers the same object with the provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_HabilitacoesSecundario_Log", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_HabilitacoesSecundario_Log")> _
		Public Property Pk_HabilitacoesSecundario_Log() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_HabilitacoesSecundario_Log)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_HabilitacoesSecundario_Log, value)
			End Set
		End Property

		<XmlAttribute("Fk_HabilitacoesSecundario")> _
		Public Property Fk_HabilitacoesSecundario() As Integer
			Get
				' A null column is returned as 0, so a missing reference and a stored 0 read the
				' same. Use Fk_HabilitacoesSecundarioHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HabilitacoesSecundario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_HabilitacoesSecundario, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes Nothing. Setting True writes 0 only when the column is currently
		''' null and leaves an existing value alone: null becomes 0, while 7 stays 7.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_HabilitacoesSecundarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HabilitacoesSecundario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HabilitacoesSecundario)
				If Not value Then
					SetColumnValue(Columns.Fk_HabilitacoesSecundario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_HabilitacoesSecundario, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ValorActualTransita10Ano")> _
		Public Property ValorActualTransita10Ano() As Decimal
			Get
				' A null column is read as 0, the same as a stored 0.00; only
				' ValorActualTransita10AnoHasValue shows the difference.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorActualTransita10Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorActualTransita10Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorActualTransita10AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorActualTransita10Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null value stores 0, so the getter result does not change
				' while the HasValue flag becomes True.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorActualTransita10Ano)
				If Not value Then
					SetColumnValue(Columns.ValorActualTransita10Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorActualTransita10Ano, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ValorActualTransita11Ano")> _
		Public Property ValorActualTransita11Ano() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorActualTransita11Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorActualTransita11Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorActualTransita11AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorActualTransita11Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' This follows the same pairing as ValorActualTransita10AnoHasValue: False clears
				' the column, and True fills only a null with 0.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorActualTransita11Ano)
				If Not value Then
					SetColumnValue(Columns.ValorActualTransita11Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorActualTransita11Ano, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DataHora")> _
		Public Property DataHora() As DateTime
			Get
				' A null timestamp is returned as 1 January 1900 rather than Nothing, so callers
				' comparing dates should check DataHoraHasValue first.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataHora)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataHora, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataHoraHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataHora) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null column stores the same 1900-01-01 value the getter
				' already returns for null, so only DataHoraHasValue shows the change.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataHora)
				If Not value Then
					SetColumnValue(Columns.DataHora, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataHora, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed column accessors read Schema.Columns by position, not by name. Index 0 is the key
		''' because it is the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_HabilitacoesSecundario_LogColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_HabilitacoesSecundarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ValorActualTransita10AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ValorActualTransita11AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DataHoraColumn() As TableSchema.TableColumn
			Get
				' Index 4 is DataHora, the fifth and last column added.
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' GetColumnValue and SetColumnValue receive these strings as column names, so each must
		''' equal a ColumnName set in GetTableSchema, including the upper-case PK and FK prefixes. x
		''' is the instance member a Structure requires, because shared fields do not count as one.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_HabilitacoesSecundario_Log As String = "PK_HabilitacoesSecundario_Log"
			Public Shared Fk_HabilitacoesSecundario As String = "FK_HabilitacoesSecundario"
			Public Shared ValorActualTransita10Ano As String = "ValorActualTransita10Ano"
			Public Shared ValorActualTransita11Ano As String = "ValorActualTransita11Ano"
			Public Shared DataHora As String = "DataHora"
		End Structure
#End Region
	End Class
End Namespace
