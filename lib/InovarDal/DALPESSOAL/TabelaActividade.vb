Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the TabelaActividades table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TabelaActividade
		Inherits ActiveRecord(Of TabelaActividade)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared schema before applying defaults, so SetDefaults and MarkNew see the
		''' full column list. The record is then flagged as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. ForceDefaults runs only when the flag is True, so False yields a new
		''' record with no defaults applied.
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
		''' Loads an existing row by key. The record is not marked new, so its state comes from the
		''' load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column match. Use a Columns name so it lines up with the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema when BaseSchema is still Nothing, so shared callers work before any
		''' instance exists.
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
		''' Builds the four-column description once per type and registers it with the
		''' "SubSonicProviderPessoal" provider under "TabelaActividades". The add order fixes
		''' indexes 0 to 3 in the typed column accessors, with the key at index 1.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("TabelaActividades", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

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

				' Auto-incremented and not nullable, so the database supplies the key for new
				' rows.
				Dim colvarPk_Actividade As New TableSchema.TableColumn(schema)
				colvarPk_Actividade.ColumnName = "PK_Actividade"
				colvarPk_Actividade.DataType = DbType.Int32
				colvarPk_Actividade.MaxLength = 0
				colvarPk_Actividade.AutoIncrement = True
				colvarPk_Actividade.IsNullable = False
				colvarPk_Actividade.IsPrimaryKey = True
				colvarPk_Actividade.IsForeignKey = False
				colvarPk_Actividade.IsReadOnly = False
				schema.Columns.Add(colvarPk_Actividade)

				Dim colvarActividade As New TableSchema.TableColumn(schema)
				colvarActividade.ColumnName = "Actividade"
				colvarActividade.DataType = DbType.Int32
				colvarActividade.MaxLength = 0
				colvarActividade.AutoIncrement = False
				colvarActividade.IsNullable = True
				colvarActividade.IsPrimaryKey = False
				colvarActividade.IsForeignKey = False
				colvarActividade.IsReadOnly = False
				schema.Columns.Add(colvarActividade)

				Dim colvarCodME As New TableSchema.TableColumn(schema)
				colvarCodME.ColumnName = "CodME"
				colvarCodME.DataType = DbType.Int32
				colvarCodME.MaxLength = 0
				colvarCodME.AutoIncrement = False
				colvarCodME.IsNullable = True
				colvarCodME.IsPrimaryKey = False
				colvarCodME.IsForeignKey = False
				colvarCodME.IsReadOnly = False
				schema.Columns.Add(colvarCodME)

				' Set only after all four columns are added. Schema checks this field to decide
				' whether to build again.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("TabelaActividades", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A null column reads as 0. Use AnoCivilHasValue to tell a missing year from a stored
		''' zero.
		''' </summary>
		<XmlAttribute("AnoCivil")> _
		Public Property AnoCivil() As Integer
			Get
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

		''' <summary>
		''' Setting False stores null. Setting True stores 0 only when the column is null, so an
		''' existing 7 stays 7. XmlIgnore keeps the flag out of XML output.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoCivilHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If Not value Then
					SetColumnValue(Columns.AnoCivil, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoCivil, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Read as a plain Integer without null handling, matching the non-nullable key. It has no
		''' HasValue companion.
		''' </summary>
		<XmlAttribute("Pk_Actividade")> _
		Public Property Pk_Actividade() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Actividade)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Actividade, value)
			End Set
		End Property

		''' <summary>
		''' A null column reads as 0, the same as a stored 0. ActividadeHasValue distinguishes them.
		''' </summary>
		<XmlAttribute("Actividade")> _
		Public Property Actividade() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Actividade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Actividade, value)
			End Set
		End Property

		''' <summary>
		''' True fills 0 only when the column is null. False clears it to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property ActividadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Actividade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Actividade)
				If Not value Then
					SetColumnValue(Columns.Actividade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Actividade, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null column reads as 0. Check CodMEHasValue before treating 0 as a real code.
		''' </summary>
		<XmlAttribute("CodME")> _
		Public Property CodME() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodME)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CodME, value)
			End Set
		End Property

		''' <summary>
		''' True fills 0 only when the column is null. False clears it to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property CodMEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CodME) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodME)
				If Not value Then
					SetColumnValue(Columns.CodME, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CodME, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property AnoCivilColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' The key is at index 1 because it is the second column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ActividadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ActividadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CodMEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name strings passed to GetColumnValue and SetColumnValue. Each must match the
		''' ColumnName in GetTableSchema, for example "PK_Actividade" with its capitalized prefix.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared AnoCivil As String = "AnoCivil"
			Public Shared Pk_Actividade As String = "PK_Actividade"
			Public Shared Actividade As String = "Actividade"
			Public Shared CodME As String = "CodME"
		End Structure
#End Region
	End Class
End Namespace
